Imports System.IO

' Job 7: writing fuses, flash and EEPROM with read-back verification, through Form1's own steps in
' the order Firm_write_Click takes them (its confirmation and result boxes left out), and through
' the Write button itself.
Public Class WriteTests

    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ' An Intel HEX file of 16-byte data records from address start, then the end record.
    Private Sub WriteHex(name As String, start As Integer, data() As Byte)
        Dim lines As New List(Of String)
        For offset = 0 To data.Length - 1 Step 16
            Dim record = {CByte(Math.Min(16, data.Length - offset)), CByte((start + offset) >> 8), CByte((start + offset) And &HFF), CByte(0)}.Concat(data.Skip(offset).Take(16)).ToArray()
            Dim checksum = CByte((256 - record.Sum(Function(b) CInt(b)) Mod 256) Mod 256)
            lines.Add(":" & String.Concat(record.Concat({checksum}).Select(Function(b) b.ToString("X2"))))
        Next
        lines.Add(":00000001FF")
        File.WriteAllLines(Path.Combine(folder, name), lines)
    End Sub

    Private Shared Function Pattern(length As Integer, seed As Integer) As Byte()
        Return Enumerable.Range(0, length).Select(Function(i) CByte((i * 7 + seed) And &HFF)).ToArray()
    End Function

    Private Function FormWithFiles() As FanduineW1.Form1
        Dim form = NewForm()
        Member(Of TextBox)(form, "FirmwareFolder").Text = folder
        Member(Of TextBox)(form, "FlashProgram").Text = "APP.HEX"
        Member(Of TextBox)(form, "EEPROMData").Text = "APP.EEP"
        Return form
    End Function

    ' Flash: in LVSP the ATmega328P's whole 32 KB, in HVSP from 0x100 over a few pages, the last
    ' only partly filled. EEPROM from 0x0B.
    <Theory>
    <InlineData("A9000003", False, "DD F7 FD", 0, 32768)>
    <InlineData("A9000004", True, "5D E1 FF", &H100, 300)>
    Public Sub WritesAndVerifiesFusesFlashAndEeprom(serial As String, hvsp As Boolean, fuses As String, flashStart As Integer, flashLength As Integer)
        Dim flash = Pattern(flashLength, 3), eeprom = Pattern(10, 5)
        WriteHex("APP.HEX", flashStart, flash)
        WriteHex("APP.EEP", &HB, eeprom)
        Dim form = FormWithFiles()
        ChooseDevice(form, serial, hvsp)
        For Each stepName In {"FT232R_Open", "AVR_Open", "Write_Fuse", "Write_Flash", "Write_EEP", "AVR_Close", "FT232R_Close"}
            CallPrivate(form, stepName)
        Next

        Assert.Equal(fuses, Member(Of Label)(form, "FuseRead").Text)
        For Each bar In {"ProgressBar_Fuse", "ProgressBar_Flash", "ProgressBar_EEPROM"}
            Assert.Equal(100, Member(Of ProgressBar)(form, bar).Value)
        Next
        Dim image = File.ReadAllBytes(Path.Combine(ImageDir, serial & ".bin"))
        Assert.Equal(flash, image.Skip(flashStart).Take(flashLength).ToArray())
        Assert.Equal(eeprom, image.Skip(32768 + &HB).Take(10).ToArray())
        Assert.Equal(fuses, String.Join(" ", {image(32768 + 1024 + 1), image(32768 + 1024), image(32768 + 1024 + 2)}.Select(Function(b) b.ToString("X"))))
    End Sub

    ' After an error message the next try works: the first stops at a fuse box that is not hex, with
    ' the FT232R already open. Every message box is answered with its first button, Yes or OK.
    <Fact>
    Public Sub NextWriteWorksAfterAnError()
        WriteHex("APP.HEX", 0, Pattern(200, 1))
        WriteHex("APP.EEP", 0, Pattern(8, 2))
        Dim form = FormWithFiles()
        ChooseDevice(form, "A9000005", False)
        Dim answers As New Timer With {.Interval = 100}
        AddHandler answers.Tick, Sub()
                                     For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f IsNot FanduineW1.Form1).ToList()
                                         box.Controls.OfType(Of Button)().First().PerformClick()
                                     Next
                                 End Sub
        answers.Start()
        Member(Of CheckBox)(form, "CheckBox_Fuse").Checked = True
        Member(Of TextBox)(form, "HFuse").Text = "XY"
        Raise(Member(Of Button)(form, "Firm_write"), "Click")
        Assert.Equal(0, Member(Of ProgressBar)(form, "ProgressBar_Flash").Value)
        Member(Of CheckBox)(form, "CheckBox_Fuse").Checked = False
        Raise(Member(Of Button)(form, "Firm_write"), "Click")
        answers.Stop()

        Assert.Equal(100, Member(Of ProgressBar)(form, "ProgressBar_Flash").Value)
        Assert.Equal(100, Member(Of ProgressBar)(form, "ProgressBar_EEPROM").Value)
    End Sub

    <Fact>
    Public Sub HexFileRules()
        Dim form = FormWithFiles()
        ' The first record's address begins the image, and the data records follow it.
        File.WriteAllLines(Path.Combine(folder, "APP.HEX"), {":020000021000EC", ":10010000000102030405060708090A0B0C0D0E0F68", ":04011000101112139E", ":00000001FF"})
        Dim args As Object() = {1, New Byte(33000) {}, 0, 0, 0}
        CallPrivate(form, "Read_HEXEEP_File", args)
        Assert.Equal({&H100, &H113, 0}, {args(2), args(3), args(4)})
        Assert.Equal(Enumerable.Range(0, 20).Select(Function(i) CByte(i)), CType(args(1), Byte()).Take(20))
        ' A file with no data records, or no file, is invalid.
        File.WriteAllLines(Path.Combine(folder, "APP.EEP"), {":00000001FF"})
        args = {0, New Byte(33000) {}, 0, 0, 0}
        CallPrivate(form, "Read_HEXEEP_File", args)
        Assert.Equal(1, args(4))
        Member(Of TextBox)(form, "FlashProgram").Text = "MISSING.HEX"
        args = {1, New Byte(33000) {}, 0, 0, 0}
        CallPrivate(form, "Read_HEXEEP_File", args)
        Assert.Equal(1, args(4))
    End Sub

    <Fact>
    Public Sub FuseBoxesAreCheckedBeforeWriting()
        Dim form = NewForm()
        Member(Of TextBox)(form, "HFuse").Text = "XY"
        Assert.Equal(Message("ErrInputFuse"), Assert.ThrowsAny(Of Exception)(Sub() CallPrivate(form, "Write_Fuse")).Message)
        ' In LVSP a high fuse below 80 is refused.
        Member(Of RadioButton)(form, "ATtiny85").Checked = True
        Assert.Equal(Message("ErrHFuseLimit"), Assert.ThrowsAny(Of Exception)(Sub() CallPrivate(form, "Write_Fuse")).Message)
    End Sub
End Class
