Imports System.Reflection

' Jobs 1, 2, 6 and 8: start, close, default fuses, and Flash keeping EEPROM checked.
Public Class WindowTests

    <Fact>
    Public Sub CloseStoresTheFolderAndFilesAndTheNextStartShowsThem()
        Dim form = NewForm()
        Member(Of TextBox)(form, "FirmwareFolder").Text = "/firmware/blink"
        Member(Of TextBox)(form, "FlashProgram").Text = "BLINK.HEX"
        Member(Of TextBox)(form, "EEPROMData").Text = "BLINK.EEP"
        CallPrivate(form, "Save_Config")
        ' The application framework saves My.Settings when the program shuts down.
        Dim framework = GetType(FanduineW1.Form1).Assembly.GetType("FanduineW1.My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        ' OnShutdown is the framework step that saves My.Settings. Without it, the Reload below
        ' would bring back the older stored values.
        CallPrivate(framework, "OnShutdown")
        Dim settings = GetType(FanduineW1.Form1).Assembly.GetType("FanduineW1.My.MySettings").GetProperty("Default").GetValue(Nothing)
        ' Reload drops the in-memory values, so the next form sees only what was stored.
        CallPrivate(settings, "Reload")

        Dim nextStart = NewForm()
        ' The Load handler is what puts the stored folder and file names into the boxes.
        Raise(nextStart, "Load")
        Assert.Equal("/firmware/blink", Member(Of TextBox)(nextStart, "FirmwareFolder").Text)
        Assert.Equal("BLINK.HEX", Member(Of TextBox)(nextStart, "FlashProgram").Text)
        Assert.Equal("BLINK.EEP", Member(Of TextBox)(nextStart, "EEPROMData").Text)
    End Sub

    <Fact>
    Public Sub DeviceAndRevisionRadiosSetTheDefaultFuses()
        Dim form = NewForm()
        Dim expected = {
            ("ATmega88", "DD F7 FF"), ("ATmega168", "DD F7 FF"), ("ATmega328P", "DD F7 FD"), ("Fuse_Rev7", "DD F2 FD"),
            ("Fuse_Rev8", "DD F7 FD"), ("ATtiny85", "5D E1 FF"), ("OtherDevice2kB", "DD F2 FF"),
            ("OtherDevice8kB", "DD F2 FF"), ("OtherDevice16kB", "DD F2 FF")}
        ' All the radios are checked in turn on one form, so each radio must rewrite all three
        ' boxes. Otherwise the previous radio's values would remain. Fuse_Rev7 and Fuse_Rev8
        ' differ only in the low fuse, F2 against F7.
        For Each radio In expected
            Member(Of RadioButton)(form, radio.Item1).Checked = True
            Dim fuses = Member(Of TextBox)(form, "HFuse").Text & " " & Member(Of TextBox)(form, "LFuse").Text & " " & Member(Of TextBox)(form, "EFuse").Text
            Assert.Equal(radio.Item2, fuses)
        Next
    End Sub

    <Fact>
    Public Sub FlashKeepsEepromChecked()
        Dim form = NewForm()
        Dim flash = Member(Of CheckBox)(form, "CheckBox_Flash")
        Dim eeprom = Member(Of CheckBox)(form, "CheckBox_EEPROM")
        eeprom.Checked = False
        ' While Flash is checked, clearing EEPROM does not stick.
        Assert.True(eeprom.Checked)
        flash.Checked = False
        eeprom.Checked = False
        ' Once Flash is unchecked, EEPROM can be cleared, and checking Flash again checks it.
        Assert.False(eeprom.Checked)
        flash.Checked = True
        Assert.True(eeprom.Checked)
    End Sub
End Class
