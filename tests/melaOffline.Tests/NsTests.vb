''' <summary>
''' Tests the ns helper library one job at a time: the key=value parameter file and its editing
''' form, byte-array hashing, encryption, compression and serialization, code strings, collection
''' helpers, date overlap, parent form lookup and system queries. Each test builds its own temp
''' files or objects, so tests share no state. The form tests point DISPLAY at :99 when it is unset
''' so WinForms can open windows.
''' </summary>
Public Class NsTests

    Private Shared Function TmpFile(ByVal testo As String) As String
        ' GetTempFileName creates an empty temp file, which the text then overwrites, and the path
        ' is returned through the function name.
        TmpFile = IO.Path.GetTempFileName
        IO.File.WriteAllText(TmpFile, testo)
    End Function

    <Fact>
    Public Sub ParTxt_LoadItemSave()
        ' Blank lines are skipped and only the first = splits a line, so 2 items load and url
        ' keeps its query string.
        Dim f = TmpFile("a=1" & vbLf & vbLf & "url=http://h/?x=y" & vbLf)
        Dim p As New ns.ndPar.clsParTxt
        p.ndLoad(f)
        Assert.Equal(f, p.ndFileName)
        Assert.Equal(2, p.ndLstItem.Count)
        Assert.Equal("http://h/?x=y", p.item("url"))
        Assert.Null(p("manca"))
        ' Saving keeps the loaded keys in their order with their new values, appends new keys and
        ' drops the blank line. The integer 5 reads back as the string 5.
        p("ver") = 5
        p("a") = "2"
        p.ndSave()
        Dim p2 As New ns.clsParTxt
        p2.ndLoad(f)
        Assert.Equal({"a=2", "url=http://h/?x=y", "ver=5"}, IO.File.ReadAllLines(f))
        Assert.Equal("5", p2("ver"))
    End Sub

    <Fact>
    Public Sub ParTxt_Form()
        If Environment.GetEnvironmentVariable("DISPLAY") = "" Then Environment.SetEnvironmentVariable("DISPLAY", ":99")
        Dim f = TmpFile("a=1" & vbLf & "b=2")
        Dim p As New ns.ndPar.clsParTxt
        p.ndLoad(f)
        Using frm As New ns.ndPar.frmParTxt(p)
            frm.Show()
            Windows.Forms.Application.DoEvents()
            Dim dgv = CType(frm.Controls.Find("dgv", True)(0), Windows.Forms.DataGridView)
            Dim btn = CType(frm.Controls.Find("tlsMenu", True)(0), Windows.Forms.ToolStrip).Items("btnSalva")
            ' Keys fill the first grid column and values the second. btnSalva is enabled only
            ' while there are unsaved edits.
            Assert.Equal("b", dgv.Rows(1).Cells(0).Value)
            Assert.False(btn.Enabled)
            dgv.Rows(1).Cells(1).Value = "3"
            Assert.True(btn.Enabled)
            btn.PerformClick()
            Assert.False(btn.Enabled)
            Assert.Equal({"a=1", "b=3"}, IO.File.ReadAllLines(f))
            ' modifica non salvata: alla chiusura chiede, No la lascia aperta
            dgv.Rows(0).Cells(1).Value = "9"
            Dim chiesto As String = Nothing
            ' The timer answers the confirmation dialog with No by setting its DialogResult, which
            ' closes the modal dialog. Close is then cancelled, so the form stays visible and the
            ' edit stays unsaved.
            Dim tmr As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     For Each o In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                         If o IsNot frm Then chiesto = o.Text : o.DialogResult = Windows.Forms.DialogResult.No
                                     Next
                                 End Sub
            tmr.Start()
            frm.Close()
            tmr.Stop()
            Assert.Equal("Attenzione", chiesto)
            Assert.True(frm.Visible)
            Assert.Equal("a=1", IO.File.ReadAllLines(f)(0))
            ' una riga nuova con chiave ripetuta e valore vuoto
            CType(dgv.DataSource, DataTable).Rows.Add("b", DBNull.Value)
            btn.PerformClick()
            Assert.Equal({"a=9", "b="}, IO.File.ReadAllLines(f))
        End Using
    End Sub

    <Fact>
    Public Sub ByteArray_Jobs()
        Dim abc = Text.Encoding.ASCII.GetBytes("abc")
        ' Digests are compared as lowercase hex, with BitConverter's dashes removed.
        Assert.Equal("a9993e364706816aba3e25717850c26c9cd0d89d", BitConverter.ToString(ns._byteArray.ndHashSHA1(abc)).Replace("-", "").ToLower)
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", BitConverter.ToString(ns.ndHashMD5(abc)).Replace("-", "").ToLower)
        Dim f = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString, "sub", "x.bin")
        ' The folders in the path do not exist yet, so the write passes only if they get created.
        ns.ndIO.ndWriteFile(f, abc, True)
        Assert.True(ns._byteArray.ndIsEqual(ns.ndIO.ndHashSHA1(f), ns._byteArray.ndHashSHA1(abc)))
        Dim k(31) As Byte, iv(31) As Byte
        k(0) = 7 : iv(5) = 3
        Dim c = ns.ndCrypt(abc, k, iv)
        ' The 3-byte input comes out as 32 bytes and decrypts back with the same key and IV.
        Assert.Equal(32, c.Length)
        Assert.Equal(abc, ns.ndDecrypt(c, k, iv))
        Dim big(5000) As Byte
        big(4000) = 1
        ' 5001 bytes with one byte set survive a zip round trip.
        Assert.Equal(big, ns.ndUnzip(ns.ndZip(big)))
        Dim d As New Dictionary(Of String, Object) From {{"f.txt", abc}}
        Dim ms As New IO.MemoryStream
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, d)
        ' ndDeserialize reads BinaryFormatter output, here a dictionary from name to bytes.
        Assert.Equal(abc, CType(ns.ndDeserialize(ms.ToArray), Dictionary(Of String, Object))("f.txt"))
        Assert.Equal("abc", ns.ndToStr(abc))
        Assert.Equal("", ns.ndToStr(Nothing))
        ' ndIsEqual gives False for a shorter array, a differing byte and Nothing.
        Assert.False(ns._byteArray.ndIsEqual(abc, {97, 98}))
        Assert.False(ns._byteArray.ndIsEqual(abc, {97, 98, 100}))
        Assert.False(ns._byteArray.ndIsEqual(abc, Nothing))
        Assert.False(ns._object.ndIsEqual(abc, abc.Clone, True))
    End Sub

    <Fact>
    Public Sub ToCodeString_Branches()
        Dim b As Byte() = {&H10, &H32, &H54}
        ' Without arguments every character comes out. A length argument cuts the result to 3 or 4
        ' characters, and blockLength puts a dash after each full block counted from the start,
        ' giving 1234-56 and 123-456.
        Assert.Equal("123456", ns.ndToCodeString(b))
        Assert.Equal("1234-56", ns.ndToCodeString(b, blockLength:=4))
        Assert.Equal("123-456", ns.ndToCodeString(b, blockLength:=3))
        Assert.Equal("123", ns.ndToCodeString(b, 3))
        Assert.Equal("1234", ns.ndToCodeString(b, 4))
    End Sub

    <Fact>
    Public Sub Collections_Jobs()
        Dim d As New Dictionary(Of String, Integer)
        ns.ndAddOrSet(d, "a", 1)
        ns.ndAddOrSet(d, "a", 2)
        ' ndAddOrSet replaces the value of an existing key, and ndGet returns the given default
        ' for a missing one.
        Assert.Equal(2, ns.ndGet(d, "a", 0))
        Assert.Equal(-1, ns.ndGet(d, "b", -1))
        Dim l As New List(Of String) From {"Id", "Nome"}
        ' ndContains ignores case unless False is passed.
        Assert.True(ns._IEnumerable.ndContains(l, "nome"))
        Assert.False(ns._IEnumerable.ndContains(l, "nome", False))
        Assert.True(ns.ndIsInList("ID", l.ToArray))
        ' Values are joined inside parentheses, and an empty list gives an empty string, not ().
        Assert.Equal("(1,2)", ns._IEnumerable.ndToString(New List(Of Long) From {1, 2}))
        Assert.Equal("", ns._IEnumerable.ndToString(New List(Of Long)))
        Dim ci As New Dictionary(Of String, Integer)(New ns.ndGen.clsCaseInsensitiveEqualityComparer) From {{"Tab", 1}}
        Assert.True(ci.ContainsKey("TAB"))
        Assert.Equal(-1, ns.nvl(DBNull.Value, -1))
    End Sub

    <Fact>
    Public Sub Overlap_Branches()
        Dim g = Function(n As Integer) #1/1/2020#.AddDays(n)
        Dim dd = DateInterval.Day
        ' Overlap is counted in whole days, both ends included. Days 1-2 inside 0-5 give 2, ranges
        ' 0-4 and 2-6 share days 2, 3 and 4, and disjoint ranges give 0; swapping the two ranges
        ' gives the same result.
        Assert.Equal(0L, ns.ndOverlap(g(0), g(1), g(2), g(3), dd))
        Assert.Equal(2L, ns.ndOverlap(g(1), g(2), g(0), g(5), dd))
        Assert.Equal(2L, ns.ndOverlap(g(0), g(5), g(1), g(2), dd))
        Assert.Equal(3L, ns.ndOverlap(g(0), g(4), g(2), g(6), dd))
        Assert.Equal(3L, ns.ndOverlap(g(2), g(6), g(0), g(4), dd))
        ' A start after its end throws a plain Exception.
        Assert.Throws(Of Exception)(Function() ns.ndOverlap(g(1), g(0), g(0), g(1), dd))
    End Sub

    <Fact>
    Public Sub ParentForm()
        If Environment.GetEnvironmentVariable("DISPLAY") = "" Then Environment.SetEnvironmentVariable("DISPLAY", ":99")
        Using frm As New Windows.Forms.Form, pnl As New Windows.Forms.Panel, btn As New Windows.Forms.Button
            ' A control outside any form gives Nothing; nested in a panel, it still reaches its
            ' form.
            Assert.Null(ns.ndParentForm(btn))
            pnl.Controls.Add(btn)
            frm.Controls.Add(pnl)
            Assert.Same(frm, ns.ndParentForm(btn))
        End Using
    End Sub

    <Fact>
    Public Sub System_Jobs()
        ' The drive name equals the given path, and an unknown drive throws a plain Exception.
        Assert.Equal("/", ns.ndSystem.clsSystem.clsMyComputer.ndGetDriveInfo("/").Name)
        Assert.Throws(Of Exception)(Function() ns.ndSystem.clsSystem.clsMyComputer.ndGetDriveInfo("Q:\"))
        Assert.True(ns.ndSystem.clsSystem.clsNetwork.ndPing("127.0.0.1"))
        Dim cats = ns.ndSystem.clsSystem.clsMonitor.ndGetCategories
        ' The category is found from the lower-case name processor, and an unknown category
        ' throws. The _Total processor time read must be 0 or more.
        Assert.NotEmpty(ns.ndSystem.clsSystem.clsMonitor.ndGetCounters(cats, "processor"))
        Assert.Throws(Of Exception)(Function() ns.ndSystem.clsSystem.clsMonitor.ndGetCounters(cats, "nessuna"))
        Assert.True(ns.ndSystem.clsSystem.clsMonitor.ndGetCounter("Processor", "% Processor Time", "_Total", ".") >= 0)
    End Sub

End Class
