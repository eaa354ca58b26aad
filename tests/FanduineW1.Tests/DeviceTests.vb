' Jobs 4 and 5: the FT232RL list and reading the chip, through the stand-in of stubs/ftd2xx.
Public Class DeviceTests

    <Fact>
    Public Sub ListsEveryAttachedSerial()
        Dim form = NewForm()
        Dim list = Member(Of ComboBox)(form, "FT232RL_Serial")
        ' Clicking the list is what fills it. NewForm's FTD2XX_DEVICES names five serials, and
        ' they are expected in that same order.
        Raise(list, "Click")
        Assert.Equal({"A9000001", "A9000002", "A9000003", "A9000004", "A9000005"}, list.Items.Cast(Of String)().ToArray())
    End Sub

    <Theory>
    <InlineData("A9000001", False, "1E 95 F", "ATmega328P", "DD", "F7", "FD")>
    <InlineData("A9000002", True, "1E 93 B", "ATtiny85", "5D", "E1", "FF")>
    Public Sub ChoosingADeviceReadsTheChip(serial As String, hvsp As Boolean, signature As String, device As String, high As String, low As String, extended As String)
        Dim form = NewForm()
        ' ChooseDevice checks the mode radio before selecting the serial, because selecting the
        ' serial is what reads the chip.
        ChooseDevice(form, serial, hvsp)
        Assert.Equal("D9 62 FF", Member(Of Label)(form, "FuseRead").Text)
        ' The stub's 1E950F shows as "1E 95 F", so the last byte is written without a leading
        ' zero.
        Assert.Equal(signature, Member(Of Label)(form, "SignatureRead").Text)
        Assert.True(Member(Of RadioButton)(form, device).Checked)
        ' The fuse boxes get the detected device's defaults, the same values
        ' DeviceAndRevisionRadiosSetTheDefaultFuses expects.
        Assert.Equal({high, low, extended}, {Member(Of TextBox)(form, "HFuse").Text, Member(Of TextBox)(form, "LFuse").Text, Member(Of TextBox)(form, "EFuse").Text})
    End Sub
End Class
