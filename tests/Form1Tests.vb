Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Linq
Imports Xunit
Imports _DB2_Test

' Each test shows a new Form1, as the program does at its start, and drives it by its controls.
Public Class Form1Tests
    Implements IDisposable

    Const HostConnection = "Data Source=127.0.0.1,1433;User ID=test;Password=test"
    ReadOnly form As New Form1
    ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Sub New()
        Directory.CreateDirectory(folder)
        form.Show()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    Function Grid() As DataTable
        Return CType(Find(form, "DataGridView1"), DataGridView).DataSource
    End Function

    <Fact>
    Sub Start_FillsConnectionFromLastMatchingRow_AndListsSqlSettings()
        Assert.Equal("dsn=DB2Test;uid=db2test;pwd=db2test", Find(form, "TextBox1").Text)
        Dim combo = CType(Find(form, "ComboBox1"), ComboBox)
        Assert.Equal({"SELECT * FROM host WHERE 1 = 0", "SELECT dokumentid FROM host WHERE dokumentid = '&MailingID&'"}, combo.Items.Cast(Of String)())

        combo.SelectedIndex = 1
        Assert.Equal(combo.Items(1), Find(form, "TextBox2").Text)
    End Sub

    <Fact>
    Sub Test_SaysOk_OrTheDriversError()
        Assert.Equal({"Start", "OK"}, Click(form, "Button2"))

        Find(form, "TextBox1").Text = "dsn=DB2Test;uid=db2test;pwd=wrong"
        Assert.Contains("password authentication failed", Click(form, "Button2")(1))
    End Sub

    <Fact>
    Sub Run_ShowsRowsReplacesShapeAndShowsErrors_ExportWritesLastResult()
        Dim table = "run_" & Guid.NewGuid().ToString("N")
        Using conn As New OdbcConnection(Find(form, "TextBox1").Text)
            conn.Open()
            Dim cmd As New OdbcCommand("CREATE TABLE " & table & " (id int, name varchar(20))", conn)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO " & table & " VALUES (?, ?)"
            For id = 1 To 2
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("id", id)
                cmd.Parameters.AddWithValue("name", {"eins", "zwei"}(id - 1))
                cmd.ExecuteNonQuery()
            Next
            Try
                Dim query = Find(form, "TextBox2")
                query.Text = "SELECT id, name FROM " & table & " ORDER BY id"
                Assert.Equal({"Start", "OK"}, Click(form, "Button4"))
                Assert.Equal({"eins", "zwei"}, Grid().Rows.Cast(Of DataRow).Select(Function(r) r("name")))

                Dim export = Path.Combine(folder, "export.xml")
                Click(form, "Button6", export)
                Dim ds As New DataSet
                ds.ReadXml(export)
                Assert.Equal("zwei", ds.Tables(0).Rows(1)("name"))
                Assert.Contains("missing", Click(form, "Button6", Path.Combine(folder, "missing", "export.xml")).Single())
                Click(form, "Button6", Path.Combine(folder, "cancelled.xml"), False)
                Assert.False(File.Exists(Path.Combine(folder, "cancelled.xml")))

                query.Text = "SELECT 1 AS x"
                Click(form, "Button4")
                Assert.Equal({"x"}, Grid().Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))

                query.Text = "SELECT nope FROM " & table
                Assert.Contains("nope", Click(form, "Button4")(1))
            Finally
                cmd.Parameters.Clear()
                cmd.CommandText = "DROP TABLE " & table
                cmd.ExecuteNonQuery()
            End Try
        End Using
    End Sub

    ' A file of records as the XML check reads it, with the given MailingIDs.
    Function Records(ByVal ids() As String) As String
        Dim fields = "Pages traceability xomadocid codemailintlid Mailingproduct dmerst00 arctitle valorid copycode bpkeynrinhab bpnameinhab bpkeynrsend bpnamesend userid metatype ordertyp udokid00 macckeynr contkeynr ordernr".Split(" "c)
        Dim file = Path.Combine(folder, "records.xml")
        Dim doc As New XElement("Records", ids.Select(Function(id) New XElement("Record",
            New XElement("MailingID", id), New XElement("Creationdate", "2024-03-05"), New XElement("valutadate", "2024-04-01"),
            New XElement("valoridr", "1234567CH0012345678"), fields.Select(Function(f) New XElement(f, f & "1")))))
        doc.Save(file)
        Return file
    End Function

    Function Host(ByVal id As String) As DataTable
        Dim rows As New DataTable
        Dim da As New SqlDataAdapter("SELECT * FROM host WHERE dokumentid = @id", New SqlConnection(HostConnection))
        da.SelectCommand.Parameters.AddWithValue("@id", id)
        da.Fill(rows)
        Return rows
    End Function

    <Fact>
    Sub XmlCheck_TogglesPanel_AndXmldateiShowsChosenFile()
        Dim panel = Find(form, "Panel1")
        Click(form, "btnXMLCheck")
        Assert.False(panel.Visible)
        Click(form, "btnXMLCheck")
        Assert.True(panel.Visible)
        Assert.Equal(DockStyle.Fill, panel.Dock)

        Dim file = Records({"A"})
        Click(form, "Button1", file)
        Assert.Equal(file, Find(form, "lblxmlfile").Text)
    End Sub

    <Fact>
    Sub HostCheck_ListsMissingIds_EachRunOnlyItsOwn_OrShowsError()
        Assert.Contains("[Filename]", Click(form, "Button3").Single())

        Dim ids = {1, 2, 3}.Select(Function(n) Guid.NewGuid().ToString("N")).ToArray()
        Using conn As New SqlConnection(HostConnection)
            conn.Open()
            Dim cmd As New SqlCommand("INSERT INTO host (dokumentid) VALUES (@id)", conn)
            cmd.Parameters.AddWithValue("@id", ids(1))
            cmd.ExecuteNonQuery()
        End Using
        Click(form, "Button1", Records(ids))

        For Each run In {1, 2}
            Click(form, "Button3")
            Assert.Equal({ids(0), ids(2)}, Grid().Rows.Cast(Of DataRow).Select(Function(r) r("Mailid")))
            Assert.Equal("3 / 3", Find(form, "lblprogress").Text)
        Next
    End Sub

    <Fact>
    Sub UpdateHost_InsertsMappedRecords_SoTheNextCheckListsNone()
        Dim ids = {Guid.NewGuid().ToString("N"), Guid.NewGuid().ToString("N")}
        Click(form, "Button1", Records(ids))
        CType(Find(form, "chkUpdateHost"), CheckBox).Checked = True
        Click(form, "Button3")
        Assert.Equal(ids, Grid().Rows.Cast(Of DataRow).Select(Function(r) r("Mailid")))

        Dim row = Host(ids(1)).Rows.Cast(Of DataRow).Single()
        Assert.Equal({"Pages1", "20240305", "dmerst001", "20240401", "1234567", "CH0012345678", "bpnamesend1", "ordernr1"},
                     {"anzahlseiten", "Valutadatum", "Archivdatum", "valutadatum1", "valorennr", "isinnr", "partnername_zusteller", "transactnr"}.Select(Function(c) row(c)))
        Click(form, "Button3")
        Assert.Empty(Grid().Rows)
    End Sub

    <Theory>
    <InlineData("12345", "999", "")>
    <InlineData("1234567CH0012345678", "1234567", "CH0012345678")>
    <InlineData("1234567123456789012", "1234567123456789012", "")>
    <InlineData(Nothing, "999", "")>
    Sub ValorIsin_SplitsValoridrByItsLast12Characters(ByVal valoridr As String, ByVal valorennr As String, ByVal isinnr As String)
        Dim record As New DataTable, host As New DataTable
        record.Columns.Add("valoridr") : record.Columns.Add("valorid")
        host.Columns.Add("valorennr") : host.Columns.Add("isinnr")
        Dim r = record.Rows.Add(If(valoridr, CObj(DBNull.Value)), "999")
        Dim nr = host.NewRow()
        form.valor_isin(nr, r)
        Assert.Equal({valorennr, isinnr}, {nr("valorennr"), nr("isinnr")})
    End Sub

End Class
