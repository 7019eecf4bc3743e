' Lets a user test database connections, run ad hoc ODBC queries and export their results, and
' check records from an XML file against a SQL Server database. Form1_Load takes the connection
' string from a config XML and offers the SQL-named settings as query texts. The HOST check passes
' each XML row to Check_Dokumentid, which looks up its MailingID. When chkUpdateHost is checked,
' it loads the target columns via Get_SQLDB, maps the row in Mapping_host and valor_isin, and
' writes it with Insert_rec. Verarbeitungstyp, Odata and the shared sqlconn carry state between
' these steps.
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Xml

Public Class Form1

    ''' <summary>
    ''' Holds the last ODBC query result; Button4 refills it and Button6 exports it.
    ''' </summary>
    Dim dt As New DataTable
    Dim ds As New DataSet
    ''' <summary>
    ''' Selects the setting query that the SQL helpers use; only "HOST" sets one, and
    ''' Button3_Click_1 assigns it before the check loop.
    ''' </summary>
    Dim Verarbeitungstyp As String
    ''' <summary>
    ''' One SQL Server connection from the HostConnection setting, shared by every adapter below;
    ''' Fill opens and closes it when it is closed.
    ''' </summary>
    Dim sqlconn As New SqlConnection(My.Settings.HostConnection)
    ''' <summary>
    ''' Odata holds the target columns and the mapped row to insert, odata1 the lookup result for
    ''' one MailingID, and resultdata the MailingIDs not found.
    ''' </summary>
    Dim Odata As New DataTable
    Dim odata1 As New DataTable
    Dim resultdata As New DataTable

    ''' <summary>
    ''' Among rows whose second column equals the Name setting, the first column of the last match
    ''' becomes the connection string in TextBox1.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ds.ReadXml(My.Settings.ConfigFile)
        For Each dr As DataRow In ds.Tables(My.Settings.Tablename).Rows
            If dr(1) = My.Settings.Name Then
                TextBox1.Text = dr(0)
            End If
        Next
        ComboBox1.Items.Clear()
        ' Each setting whose name starts with "SQL", in any case, offers its value as query text,
        ' e.g. SQL_Empty_HOST.
        For Each setting As Configuration.SettingsPropertyValue In My.Settings.PropertyValues
            If UCase(setting.Name.Substring(0, 3)) = "SQL" Then
                ComboBox1.Items.Add(setting.PropertyValue.ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens and closes a DB2 connection with TextBox1's string to show whether it connects; errors
    ''' appear in message boxes.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        Try
            MsgBox("Start")
            Dim Conn As New IBM.Data.DB2.DB2Connection(TextBox1.Text)
            Conn.Open()
            Conn.Close()
            MsgBox("Open / Close OK")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Try
            MsgBox("Start")
            Dim Conn As New System.Data.Odbc.OdbcConnection(TextBox1.Text)

            Conn.Open()
            Conn.Close()

            MsgBox("OK")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs)
        Try
            MsgBox("Start")
            Dim Conn As New System.Data.OleDb.OleDbConnection(TextBox1.Text)
            Conn.Open()

            Conn.Close()
            MsgBox("Open / Close OK")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Try
            MsgBox("Start")
            ' Clearing columns as well as rows lets each query bring its own schema instead of
            ' merging with the previous one.
            dt.Rows.Clear()
            dt.Columns.Clear()
            Using Conn As New System.Data.Odbc.OdbcConnection

                Conn.ConnectionString = TextBox1.Text
                Conn.Open()

                Dim da As New OdbcDataAdapter("", Conn)
                Dim cmd As New OdbcCommand
                cmd.Connection = Conn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = TextBox2.Text

                da.SelectCommand = cmd
                da.Fill(dt)

                DataGridView1.DataSource = dt

                Conn.Close()
            End Using

            MsgBox("OK")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs TextBox2 as a statement without a result set, such as an INSERT or UPDATE.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Try
            MsgBox("Start")

            Using Conn As New System.Data.Odbc.OdbcConnection
                Conn.ConnectionString = TextBox1.Text
                Dim cmd As New OdbcCommand
                cmd.Connection = Conn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = TextBox2.Text

                Conn.Open()
                cmd.ExecuteNonQuery()
                Conn.Close()
            End Using

            MsgBox("OK")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Try
            Dim sfd As New SaveFileDialog
            sfd.ShowDialog()

            ' A cancelled dialog leaves FileName empty, so nothing is written.
            If Not sfd.FileName = "" Then

                Dim ds1 As New DataSet
                ' A copy is added because a DataTable can belong to only one DataSet; adding dt
                ' itself would tie it to ds1 and make a second export fail.
                ds1.Tables.Add(dt.Copy)
                ds1.WriteXml(sfd.FileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen stored query into TextBox2 for Button4 or Button5.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        TextBox2.Text = ComboBox1.Text
    End Sub


    Private Sub btnXMLCheck_Click(sender As System.Object, e As System.EventArgs) Handles btnXMLCheck.Click
        If Not Panel1.Visible Then
            Panel1.Visible = True
            Panel1.Dock = DockStyle.Fill
        Else
            Panel1.Visible = False
        End If
    End Sub


    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        OpenFileDialog2.ShowDialog()
        If OpenFileDialog2.FileName <> "" Then
            lblxmlfile.Text = OpenFileDialog2.FileName
        End If
    End Sub

    ''' <summary>
    ''' Checks the rows of the first table in the XML file named by lblxmlfile one by one; any
    ''' exception, including one from mapping or inserting, ends the whole run at the message box.
    ''' </summary>
    Private Sub Button3_Click_1(sender As System.Object, e As System.EventArgs) Handles Button3.Click ' HOST check
        Dim i As Integer

        Verarbeitungstyp = "HOST"

        ' Reset drops both the rows and the columns from the last run, so the Mailid column is
        ' added fresh each time.
        resultdata.Reset()
        resultdata.Columns.Add("Mailid")


        Try
            Dim dso As New DataSet
            dso.ReadXml(lblxmlfile.Text)
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = dso.Tables(0).Rows.Count
            ProgressBar1.Value = 0
            i = 0
            For Each r As DataRow In dso.Tables(0).Rows ' alle Xml - Datensätze
                Check_Dokumentid(r)
                i = i + 1
                lblprogress.Text = i.ToString() + " / " + dso.Tables(0).Rows.Count.ToString()
                ProgressBar1.Value = i
                ' Lets the label and progress bar repaint during the loop.
                Application.DoEvents()
            Next
            DataGridView1.DataSource = resultdata
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the database has a row for the record's MailingID; otherwise it logs the
    ''' ID in resultdata and, if chkUpdateHost is checked, inserts a mapped copy.
    ''' </summary>
    Function Check_Dokumentid(ByVal r As DataRow) As Boolean
        Dim sql As String
        Dim sdat As SqlDataAdapter
        Dim scmd As New SqlCommand
        Dim newrow As DataRow
        ' Proof, if a record exists in hostdb
        Select Case Verarbeitungstyp
            Case "HOST"
                sql = My.Settings.SQL_HOST_Check_Dokumentid
                ' The setting query holds the placeholder &MailingID&; single quotes are doubled
                ' so the ID stays inside a SQL string literal, e.g. O'Neil becomes O''Neil.
                sql = sql.Replace("&MailingID&", CStr(r("MailingID")).Replace("'", "''"))

            Case "ZV"
            Case "BL"
        End Select
        sdat = New SqlDataAdapter(sql, sqlconn)

        scmd.Connection = sqlconn
        scmd.CommandType = CommandType.Text
        scmd.CommandText = sql

        ' Kopfdatensätze aus der HOST-DB lesen
        sdat.SelectCommand = scmd
        ' Get_SQLDB must run before Mapping_host, because Odata.NewRow needs the columns that its
        ' Fill supplies.
        If chkUpdateHost.Checked Then
            Get_SQLDB(Verarbeitungstyp)
        End If
        ' Fill appends, so old rows are cleared first; the columns from the first call are kept.
        odata1.Rows.Clear()
        sdat.Fill(odata1)


        ' exist the record in hostdb?
        If odata1.Rows.Count < 1 Then
            newrow = resultdata.NewRow
            newrow(0) = r("Mailingid")
            resultdata.Rows.Add(newrow)
            If chkUpdateHost.Checked Then
                Odata.Rows.Clear()
                Mapping_host(r)
                Insert_rec(Odata)
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills Odata from the SQL_Empty_HOST query, which gives it the target table's columns;
    ''' returns no value.
    ''' </summary>
    Function Get_SQLDB(ByVal Type As String)
        Dim sql As String
        Dim sdat As SqlDataAdapter
        Dim scmd As New SqlCommand
        Select Case Type
            Case "HOST"
                sql = My.Settings.SQL_Empty_HOST
            Case "ZV"
            Case "BL"
        End Select
        sdat = New SqlDataAdapter(sql, sqlconn)
        scmd.Connection = sqlconn
        scmd.CommandType = CommandType.Text
        scmd.CommandText = sql
        sdat.SelectCommand = scmd
        Odata.Rows.Clear()
        sdat.Fill(Odata)

    End Function
    ''' <summary>
    ''' Writes Odata's added rows; the command builder derives an INSERT for the same table from the
    ''' adapter's select text, SQL_Empty_HOST.
    ''' </summary>
    Sub Insert_rec(ByVal dt As DataTable)

        ' Insert a single record 
        Dim sql As String
        Dim sdat As SqlDataAdapter
        Select Case Verarbeitungstyp
            Case "HOST"
                sql = My.Settings.SQL_Empty_HOST
            Case "ZV"
            Case "BL"
        End Select
        sdat = New SqlDataAdapter(sql, sqlconn)

        Using sdat
            Using comm As New SqlCommandBuilder(sdat)
                sdat.InsertCommand = comm.GetInsertCommand()
                ' Update sends an INSERT only for rows in the Added state, here the one row
                ' Mapping_host added.
                sdat.Update(Odata)
                comm.Dispose()
            End Using

            sdat.Dispose()
        End Using


    End Sub

    ''' <summary>
    ''' Copies fields from an XML row into a new Odata row under the database's column names, leaves
    ''' the reference lines and standamdatum empty, and stamps the insert time.
    ''' </summary>
    Sub Mapping_host(ByRef r As DataRow)
        Dim nr As DataRow
        nr = Odata.NewRow
        nr("anzahlseiten") = r("Pages")
        nr("dokumentid") = r("mailingid")
        nr("nachvollziehbarkeit") = r("traceability")
        nr("xomadocid") = r("xomadocid")
        nr("MailingProduct") = r("codemailintlid")
        nr("MailingProductBezeichnung") = r("Mailingproduct")
        ' CDate parses the XML date and Format writes it as eight digits, e.g. 2021-03-05 becomes
        ' 20210305; an unparseable value throws.
        nr("Valutadatum") = Format(CDate(r("Creationdate")), "yyyyMMdd")
        nr("Archivdatum") = r("dmerst00")
        nr("valutadatum1") = Format(CDate(r("valutadate")), "yyyyMMdd")
        nr("betreffzeile") = r("arctitle")
        valor_isin(nr, r)
        nr("standamdatum") = ""
        nr("ex") = r("copycode")
        nr("partnernr_inhaber") = r("bpkeynrinhab")
        nr("partnername_inhaber") = r("bpnameinhab")
        nr("partnernr_zusteller") = r("bpkeynrsend")
        nr("partnername_zusteller") = r("bpnamesend")
        nr("manr") = r("userid")
        nr("metatype") = r("metatype")
        nr("ordertype") = r("ordertyp")
        nr("loadid") = r("udokid00")
        nr("vvextern1") = r("macckeynr")
        nr("vvextern2") = r("contkeynr")
        nr("referenzzeile1") = ""
        nr("Referenzzeile2") = ""
        nr("transactnr") = r("ordernr")
        nr("inserttimestamp") = Now
        Odata.Rows.Add(nr)

    End Sub

    ''' <summary>
    ''' Splits the combined identifier in valoridr into valorennr and isinnr.
    ''' </summary>
    Sub valor_isin(ByVal newrow As DataRow, ByVal r As DataRow)
        Try

            Dim Long_id As String
            Dim Kurz_id As String
            Dim pruefziffer As String
            Dim long_id1 As String

            Long_id = ""
            Kurz_id = ""
            long_id1 = ""
            pruefziffer = ""
            newrow("valorennr") = ""
            newrow("isinnr") = ""

            Long_id = r("valoridr")

            ' Under 12 characters there is no room for an ISIN part, so valorennr comes from
            ' valorid instead.
            If Long_id.Length < 12 Then
                newrow("valorennr") = r("valorid")
            Else
                ' The last 12 characters are the candidate ISIN, and everything before them is the
                ' short number.
                Kurz_id = Microsoft.VisualBasic.Left(Long_id, Len(Long_id) - 12)
                long_id1 = Microsoft.VisualBasic.Right(Long_id, 12)
                pruefziffer = Microsoft.VisualBasic.Left(long_id1, 1)
                ' An ISIN starts with a letter country code, so a non-digit there splits the
                ' value: 987654CH0009876543 gives valorennr 987654 and isinnr CH0009876543, while
                ' a digit keeps the whole value in valorennr.
                If pruefziffer <> "1" And pruefziffer <> "2" And pruefziffer <> "3" _
                And pruefziffer <> "4" And pruefziffer <> "5" And pruefziffer <> "6" _
                And pruefziffer <> "7" And pruefziffer <> "8" And pruefziffer <> "9" _
                And pruefziffer <> "0" Then

                    newrow("Valorennr") = Kurz_id
                    newrow("IsinNr") = long_id1
                Else
                    newrow("Valorennr") = Long_id
                End If
            End If
        Catch
            ' Any failure, such as a null valoridr that cannot become a string, falls back to
            ' valorid.
            newrow("Valorennr") = r("Valorid")
        End Try
    End Sub

End Class
