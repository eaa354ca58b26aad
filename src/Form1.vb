' Reads and programs the fuses, flash and EEPROM of a target microcontroller by driving an FTD2XX
' USB chip in synchronous bit-bang mode, in either a low-voltage serial mode (Mode_LVSP checked)
' or a high-voltage serial mode. The click and list handlers open the selected USB device by
' serial number, enter programming mode, run the chosen steps, then leave programming mode and
' close the device; when they catch an exception they close the handle and reset every listed USB
' device instead. Each chip operation turns command bytes into a bit-level waveform
' (AVR_Instruction_LV or AVR_Instruction_HV) and sends it in one transfer. It reads back one
' sampled byte per byte written and rebuilds the chip's reply from a single pin of those samples.
' Results flow back through ByRef er values (ERR_Valid or ERR_Invalid), which the Read_ and Write_
' layer turns into AVR_RW_Exception with a resource message, while FT_Handle and the class-level
' page buffers are shared by every operation.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Math
Public Class Form1

    ''' <summary>
    ''' Three-byte device signatures packed as first byte * &amp;H10000 + second * &amp;H100 +
    ''' third, the same packing Sig_to_Target applies to the bytes read from the chip.
    ''' </summary>
    Private Const Sig_mega88 As Int32 = &H1E930A
    Private Const Sig_mega88P As Int32 = &H1E930F
    Private Const Sig_mega168 As Int32 = &H1E9406
    Private Const Sig_mega168P As Int32 = &H1E940B
    Private Const Sig_mega328P As Int32 = &H1E950F
    Private Const Sig_tiny85 As Int32 = &H1E930B
    ''' <summary>
    ''' Default fuse triples packed as high &lt;&lt; 16, low &lt;&lt; 8 and extended in the low
    ''' byte; FuseSet splits them, so &amp;HDDF7FF fills the HFuse, LFuse and EFuse boxes with DD,
    ''' F7 and FF.
    ''' </summary>
    Private Const Fuse_mega88 As Int32 = &HDDF7FF
    Private Const Fuse_mega168 As Int32 = &HDDF7FF
    Private Const Fuse_mega328P As Int32 = &HDDF7FD
    Private Const Fuse_mega328P_Rev7 As Int32 = &HDDF2FD
    Private Const Fuse_tiny85 As Int32 = &H5DE1FF
    Private Const Fuse_otherDev As Int32 = &HDDF2FF
    ''' <summary>
    ''' Bit positions on the bit-bang port for the low-voltage wiring; MOSI 6, SCK 5 and MISO 3
    ''' correspond to the masks &amp;H40, &amp;H20 and &amp;H8 used when building and decoding LV
    ''' waveforms.
    ''' </summary>
    Private Const PWR As Byte = 0
    Private Const LED As Byte = 4
    Private Const SHDN As Byte = 1
    Private Const RST As Byte = 7
    Private Const MOSI As Byte = 6
    Private Const MISO As Byte = 3
    Private Const SCK As Byte = 5
    ''' <summary>
    ''' Bit positions for the high-voltage wiring: SDI 6 (&amp;H40), SDO 5 (&amp;H20), SII 3
    ''' (&amp;H8) and SCI 2 (&amp;H4), the same masks AVR_Instruction_HV, AVR_WR_HV and
    ''' AVR_SDO_Wait_HV use.
    ''' </summary>
    Private Const SDI As Byte = 6
    Private Const SDO As Byte = 5
    Private Const SII As Byte = 3
    Private Const SCI As Byte = 2
    ''' <summary>
    ''' Whole-port byte values; each _OFF or lowered variant differs from &amp;HFF by one cleared
    ''' bit, e.g. LED_OFF &amp;HEF clears bit 4 (LED) and RST_0V &amp;H7F clears bit 7 (RST).
    ''' </summary>
    Private Const PWR_ON As Byte = &HFF
    Private Const PWR_OFF As Byte = &HFE
    Private Const RST_0V As Byte = &H7F
    Private Const RST_5V As Byte = &HFF
    Private Const RST_12V As Byte = &HFD
    Private Const LED_ON As Byte = &HFF
    Private Const LED_OFF As Byte = &HEF
    ''' <summary>
    ''' PageEEPROM counts bytes, while the PageFlash sizes count 16-bit words, so a flash page of 64
    ''' spans 128 bytes of the hex image.
    ''' </summary>
    Private Const PageEEPROM As Int32 = 4
    Private Const PageFlash2k As Int32 = 16
    Private Const PageFlash8k As Int32 = 32
    Private Const PageFlash16k As Int32 = 64
    ''' <summary>
    ''' Status values returned through the ByRef AVR_Ready and er arguments of the AVR_ routines;
    ''' ERR_Valid has the same value 0 as FT_OK.
    ''' </summary>
    Private Const AVR_Is_Ready As Int32 = 1
    Private Const AVR_Is_Busy As Int32 = 0
    Private Const ERR_Valid As Int32 = 0
    Private Const ERR_Invalid As Int32 = 1

    ''' <summary>
    ''' Adr, Bar, LAdr and HAdr are class-level scratch values that Write_Flash and Write_EEP
    ''' reassign before every use.
    ''' </summary>
    Public Adr As Int32
    Public Bar As Int32
    ''' <summary>
    ''' Image to be programmed, one row per page counted from BgnPageNum; each entry is a 16-bit
    ''' word for flash or one byte for EEPROM, so at most 256 pages of up to 64 entries fit.
    ''' </summary>
    Public WriteData(0 To 255, 0 To PageFlash16k - 1) As Int32
    Public ReadData(0 To 255, 0 To PageFlash16k - 1) As Int32
    ''' <summary>
    ''' One page staged for a single write or read call; 65 slots hold the largest page of 64 words.
    ''' </summary>
    Public WriteBuff(0 To 64) As Int32
    Public ReadBuff(00 To 64) As Int32
    Public BuffLength As Int32

    ''' <summary>
    ''' Data bytes from the hex file in file order; 33001 slots hold a full 32768-byte image.
    ''' </summary>
    Public FileData(0 To 33000) As Byte
    ''' <summary>
    ''' Fuse bytes parsed from the text boxes (W) and read back after writing (R); Write_Fuse
    ''' compares the two sets byte by byte.
    ''' </summary>
    Public HFuseByteW As Byte
    Public LFuseByteW As Byte
    Public EFuseByteW As Byte
    Public HFuseByteR As Byte
    Public LFuseByteR As Byte
    Public EFuseByteR As Byte

    ''' <summary>
    ''' Range of the current image as set by Write_Flash or Write_EEP: first and last byte address
    ''' from the file, plus the page numbers and in-page offsets derived from them.
    ''' </summary>
    Public BgnAdr, EndAdr, BgnPageNum, EndPageNum As Int32
    Public BgnPageAdr, EndPageAdr As Int32
    Public LAdr As Int32
    Public HAdr As Int32

    ''' <summary>
    ''' Handle from FT_OpenEx used by every transfer until FT232R_Close or a catch block closes it;
    ''' FT_Status keeps the last D2XX return code.
    ''' </summary>
    Private FT_Handle As Int32
    Private FT_Status As Int32
    Private FT_Device_Count As Int32
    Private FT_Serial_Number As String
    Private FT_Description As String
    Private FT_Type As String

    ' FT API Constants
    Private Const FT_OK As Int32 = 0
    ''' <summary>
    ''' FT_LIST_NUMBER_ONLY asks FT_ListDevices for a device count, while FT_LIST_BY_INDEX combined
    ''' with FT_OPEN_BY_SERIAL_NUMBER asks for one device's serial number string.
    ''' </summary>
    Private Const FT_OPEN_BY_SERIAL_NUMBER As Int32 = 1
    Private Const FT_OPEN_BY_DESCRIPTION As Int32 = 2
    Private Const FT_LIST_NUMBER_ONLY As Int32 = &H80000000
    Private Const FT_LIST_BY_INDEX As Int32 = &H40000000
    Private Const FT_LIST_ALL As Int32 = &H20000000
    ''' <summary>
    ''' Combined in AVR_Output_LV and AVR_Output_HV to discard both the receive and transmit buffers
    ''' before each transfer, so stale samples never shift the decoded bits.
    ''' </summary>
    Private Const FT_PURGE_RX = 1
    Private Const FT_PURGE_TX = 2

    ' FT232R DLL Functions

    Private Declare Function FT_GetNumberOfDevices Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByRef lngNumberOfDevices As Int32, ByVal pvArg2 As String, ByVal lngFlags As Int32) As Int32
    ''' <summary>
    ''' This declaration and FT_GetNumberOfDevices above both bind FT_ListDevices; the flags decide
    ''' whether the first argument is a count written back or an index passed in, and the ByVal
    ''' String is marshalled as a buffer the DLL writes into.
    ''' </summary>
    Private Declare Function FT_GetDeviceString Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByVal lngDeviceIndex As Int32, ByVal lpszDeviceString As String, ByVal lngFlags As Int32) As Int32
    Private Declare Function FT_GetDeviceInfo Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByRef lngFT_Type As Int32, ByRef lngID As Int32, ByVal pucSerialNumber As String, ByVal pucDescription As String, ByRef pvDummy As Byte) As Int32
    Private Declare Function FT_ResetDevice Lib "FTD2XX.DLL" (ByVal lngHandle As Int32) As Int32

    ' FT232R DLL Functions

    ' BitBang Command
    Private Declare Function FT_SetBitMode Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByVal ucMask As Byte, ByVal ucEnable As Byte) As Int32

    Private Declare Function FT_ListDevices Lib "FTD2XX.DLL" (ByRef lngNumberOfDevices As Int32, ByVal pvArg2 As String, ByVal lngFlags As Int32) As Int32

    ''' <summary>
    ''' FT_Open and FT_OpenEx are bound under separate names so each call site gets its own
    ''' parameter types; FT_OpenBySerialNumber opens the selected device and FT_OpenByIndex is used
    ''' by FT232R_reset.
    ''' </summary>
    Private Declare Function FT_OpenByIndex Lib "FTD2XX.DLL" Alias "FT_Open" (ByVal intDeviceNumber As Int32, ByRef lngHandle As Int32) As Int32
    Private Declare Function FT_OpenByDescription Lib "FTD2XX.DLL" Alias "FT_OpenEx" (ByVal Description As String, ByVal lngFlags As Int32, ByRef lngHandle As Int32) As Int32
    Private Declare Function FT_OpenBySerialNumber Lib "FTD2XX.DLL" Alias "FT_OpenEx" (ByVal SerialNumber As String, ByVal lngFlags As Int32, ByRef lngHandle As Int32) As Int32

    Private Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal lngHandle As Int32) As Int32

    Private Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByVal lngBaudRate As Int32) As Int32

    ' Write and Read Data Command
    Private Declare Function FT_Write Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByVal lpszBuffer() As Byte, ByVal lngBufferSize As Int32, ByRef lngBytesWritten As Int32) As Int32
    ''' <summary>
    ''' In synchronous bit-bang mode each byte written produces one sampled byte to read, which is
    ''' why both Output routines read back exactly as many bytes as they wrote.
    ''' </summary>
    Private Declare Function FT_Read Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByVal lpszBuffer() As Byte, ByVal lngBufferSize As Int32, ByRef lngBytesReturned As Int32) As Int32

    'Purge
    Private Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByVal lngMask As Int32) As Int32

    Private Declare Function FT_GetBitMode Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByRef intData As Byte) As Int32

    Private Declare Function FT_SetUSBParameters Lib "FTD2XX.DLL" (ByVal lngHandle As Int32, ByVal inTransferSize As Int32, ByVal outTransferSize As Int32) As Int32
    ' Support exception
    Private Class AVR_RW_Exception
        Inherits System.ApplicationException
        ''' <summary>
        ''' Carries a resource message; the Read_, Write_ and open/close layers throw this type so
        ''' the click handlers can show ex.Message and clean up the USB device.
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class


    ' exchanged code section
    Private Sub Form1_Load(ByVal sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Read Configulation history
        Load_Config()

    End Sub

    ''' <summary>
    ''' The folder and file fields are saved to user settings before exiting, and Load_Config
    ''' restores them when the form loads.
    ''' </summary>
    Private Sub Close_Button_Click(sender As Object, e As EventArgs) Handles Close_Button.Click
        Save_Config()
        Application.Exit()
    End Sub
    ' Ccnfig
    Private Sub Save_Config()
        My.Settings.FirmFolder = FirmwareFolder.Text
        My.Settings.FlashFile = FlashProgram.Text
        My.Settings.EEPFile = EEPROMData.Text

    End Sub
    Private Sub Load_Config()
        FirmwareFolder.Text = My.Settings.FirmFolder
        FlashProgram.Text = My.Settings.FlashFile
        EEPROMData.Text = My.Settings.EEPFile
    End Sub
    ' FT232RL driver and read & display device
    Private Sub FT232RL_Serial_Clicked(sender As Object, e As EventArgs) Handles FT232RL_Serial.Click
        Dim DeviceNumber As Int32
        Dim i As Int32
        Dim temp_sn As String


        ' Do not allow free typing - only select value from dropdown
        FT232RL_Serial.DropDownStyle = ComboBoxStyle.DropDownList

        ' The list is rebuilt on every click, so devices unplugged since the last click disappear;
        ' if the count query fails the box stays empty after the message.
        FT232RL_Serial.Items.Clear()

        ' clear box (in case no devices connected)
        FT_Status = FT_GetNumberOfDevices(DeviceNumber, vbNullChar, FT_LIST_NUMBER_ONLY)
        If FT_Status <> FT_OK Then
            MsgBox(My.Resources.ErrConnectFT232RL)
            Exit Sub
        End If

        ' Otherwise add the serial numbers to the drop down
        For i = 0 To DeviceNumber - 1
            ' The DLL writes into this preallocated 8-character string, so its length bounds the
            ' serial number it can return; entries whose lookup fails are left out of the list.
            temp_sn = Space(8)
            FT_Status = FT_GetDeviceString(i, temp_sn, FT_LIST_BY_INDEX Or FT_OPEN_BY_SERIAL_NUMBER)
            If FT_Status = FT_OK Then
                FT232RL_Serial.Items.Add(temp_sn)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Selecting a device runs a read-only session: open the port, enter programming mode, read the
    ''' fuses, read the signature (which through Sig_to_Target also picks the device radio and
    ''' refills the fuse boxes), then leave programming mode and close.
    ''' </summary>
    Private Sub FT232RL_Serial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FT232RL_Serial.SelectedIndexChanged
        ' FT232RL Open Close Enable Disable by AVR
        Try
            FT232R_Open()
            AVR_Open()
            Read_Fuse()
            Read_Signature()

            AVR_Close()
            FT232R_Close()
        Catch ex As Exception
            ' Any exception lands here, not only AVR_RW_Exception; the handle is closed first
            ' because FT232R_reset reuses FT_Handle while it reopens every listed device and puts
            ' it back into reset bit mode.
            FT_Close(FT_Handle)
            FT232R_reset()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "FanduineW1")
        End Try

    End Sub
    Private Sub Firm_write_Click(sender As Object, e As EventArgs) Handles Firm_write.Click
        ' All three bars restart at 0, so a bar left full from an earlier run cannot be read as
        ' this run's result.
        ProgressBar_Fuse.Value = 0
        ProgressBar_Flash.Value = 0
        ProgressBar_EEPROM.Value = 0
        Try
            ' The confirmation comes first, so declining touches neither the USB device nor the
            ' chip.
            If MsgBox(My.Resources.MsgWriteOK, MsgBoxStyle.YesNo, "FanduineW1") <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            ' Fuse, flash and EEPROM are written in that order inside one programming-mode
            ' session; the first AVR_RW_Exception skips the remaining steps, including AVR_Close
            ' and FT232R_Close, and goes to the catch block.
            FT232R_Open()
            ' Open CPU
            AVR_Open()

            If CheckBox_Fuse.CheckState = CheckState.Checked Then
                ' Write Fuse
                Write_Fuse()
            End If

            If CheckBox_Flash.CheckState = CheckState.Checked Then
                ' Write Flash
                Write_Flash()
            End If

            If CheckBox_EEPROM.CheckState = CheckState.Checked Then
                ' Write EEPROM
                Write_EEP()
            End If

            'Close CPU
            AVR_Close()

            FT232R_Close()
            MsgBox(My.Resources.MsgwriteSuccess, MsgBoxStyle.OkOnly, "FanduineW1")

        Catch ex As AVR_RW_Exception
            ' Only AVR_RW_Exception is handled here, whereas the device-selection handler catches
            ' every exception.
            FT_Close(FT_Handle)
            FT232R_reset()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "FanduineW1")
        End Try

    End Sub

    ' Auto set AVR Device and Revision
    Private Sub Fuse_Rev_CheckedChanged(sender As Object, e As EventArgs) Handles Fuse_Rev4.CheckedChanged, Fuse_Rev8.CheckedChanged, Fuse_Rev7.CheckedChanged, Fuse_Other.CheckedChanged
        AutoFuse()
    End Sub
    Private Sub Fuse_Dev_CheckedChanged(sender As Object, e As EventArgs) Handles ATmega88.CheckedChanged, ATmega168.CheckedChanged, ATmega328P.CheckedChanged, ATtiny85.CheckedChanged, OtherDevice2kB.CheckedChanged, OtherDevice8kB.CheckedChanged, OtherDevice16kB.CheckedChanged
        AutoFuse()
    End Sub

    Private Sub AutoFuse()

        Dim Fuse As Int32

        ' The first checked device radio wins; Fuse_Rev7 only changes the result for ATmega328P,
        ' and the other-device radios all fall through to Fuse_otherDev.
        If ATmega88.Checked = True Then
            Fuse = Fuse_mega88
        ElseIf ATmega168.Checked = True Then
            Fuse = Fuse_mega168

        ElseIf ATmega328P.Checked = True Then
            If Fuse_Rev7.Checked = True Then
                Fuse = Fuse_mega328P_Rev7
            Else
                Fuse = Fuse_mega328P
            End If
        ElseIf ATtiny85.Checked = True Then
            Fuse = Fuse_tiny85
        Else
            Fuse = Fuse_otherDev
        End If

        FuseSet(Fuse)
    End Sub

    Private Sub FuseSet(ByVal Fuse As Int32)
        ' Each byte is shown in upper-case hex without padding, so a value below &H10 appears as
        ' one digit, e.g. &H05 as 5; Write_Fuse parses these boxes back as base 16.
        HFuse.Text = Convert.ToString(CByte((Fuse >> 16) And &HFF), 16).ToUpper()
        LFuse.Text = Convert.ToString(CByte((Fuse >> 8) And &HFF), 16).ToUpper()
        EFuse.Text = Convert.ToString(CByte((Fuse >> 0) And &HFF), 16).ToUpper()
    End Sub
    ' Reference Firmware File Forlder
    Private Sub FirmFolder_Click(ByVal sender As System.Object, e As System.EventArgs) Handles FirmFolder_Button.Click
        Dim Dialog As New System.Windows.Forms.FolderBrowserDialog()

        Dialog.ShowNewFolderButton = False

        Dim dlgResult As DialogResult = Dialog.ShowDialog()

        If (dlgResult = System.Windows.Forms.DialogResult.OK) Then
            FirmwareFolder.Text = Dialog.SelectedPath
        End If
        ' Dir returns the first matching file name, or an empty string when none matches; these
        ' two lines also run when the dialog is cancelled, re-scanning the folder already in the
        ' box.
        FlashProgram.Text = Dir(FirmwareFolder.Text + "\*.HEX")
        EEPROMData.Text = Dir(FirmwareFolder.Text + "\*.EEP")

    End Sub
    'Verify Write Item
    Private Sub CheckBox_Flash_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Flash.CheckedChanged
        ' Checking flash forces EEPROM on; with the EEPROM handler below, EEPROM cannot be
        ' unchecked while flash stays checked.
        If CheckBox_Flash.Checked = True Then
            CheckBox_EEPROM.Checked = True
        End If
    End Sub
    Private Sub CheckBox_EEPROM_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_EEPROM.CheckedChanged
        ' Unchecking EEPROM while flash is checked re-checks it, which raises this handler once
        ' more with no further change.
        If CheckBox_Flash.Checked = True Then
            CheckBox_EEPROM.Checked = True
        End If
    End Sub
    ' read signature
    Private Sub Read_Signature()
        ' The readers fill only Sig(1) to Sig(3); index 0 stays zero and Sig_to_Target ignores it.
        Dim Sig(0 To 4) As Byte
        Dim er As Int32

        ' Read Signature
        If Mode_LVSP.Checked = True Then
            AVR_ReadSignature_LV(Sig, er)
        Else
            AVR_ReadSignature_HV(Sig, er)
        End If
        ' A failing reader aborts the session through AVR_RW_Exception before the signature text
        ' or the device radios are touched.
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadSignature)
        End If
        ' Specify Device Target radio 
        Sig_to_Target(Sig)

    End Sub
    Private Sub Sig_to_Target(ByRef Sigbyte() As Byte)
        Const Sig_mega88 As Int32 = &H1E930A
        Const Sig_mega88P As Int32 = &H1E930F
        Const Sig_mega168 As Int32 = &H1E9406
        Const Sig_mega168P As Int32 = &H1E940B
        Const Sig_mega328P As Int32 = &H1E950F
        Const Sig_tiny85 As Int32 = &H1E930B
        Dim Sig As Int32

        ' Packs the three bytes in order, so &H1E, &H95 and &H0F give &H1E950F, which matches
        ' Sig_mega328P.
        Sig = Sigbyte(1) * &H10000 + Sigbyte(2) * &H100 + Sigbyte(3)
        ' {0:x} does not pad, so the same bytes display as 1E 95 F.
        SignatureRead.Text = String.Format("{0:x} {1:x} {2:x}", Sigbyte(1), Sigbyte(2), Sigbyte(3)).ToUpper()
        ' Each matching signature checks a device radio, which raises Fuse_Dev_CheckedChanged; the
        ' AutoFuse call after the Select also covers a radio that was already checked and so
        ' raised no event.
        Select Case Sig
            Case Sig_mega88
                ATmega88.Checked = True
            Case Sig_mega88P
                ATmega88.Checked = True
            Case Sig_mega168
                ATmega168.Checked = True
            Case Sig_mega168P
                ATmega168.Checked = True
            Case Sig_mega328P
                ATmega328P.Checked = True
            Case Sig_tiny85
                ATtiny85.Checked = True
            ' An unknown signature is reported and treated as an 8 kB other device, so Write_Flash
            ' will use 32-word pages and AutoFuse will load Fuse_otherDev.
            Case Else
                MsgBox(My.Resources.ErrUnsuportedDevice, MsgBoxStyle.Critical, "FanduineW1")
                OtherDevice8kB.Checked = True
        End Select
        AutoFuse()
    End Sub
    ' Read Fuse
    Private Sub Read_Fuse()
        Dim HFuseByte As Byte
        Dim LFuseByte As Byte
        Dim EFuseByte As Byte
        Dim er As Int32

        ' Mode_LVSP selects the low-voltage routines here and at every other dispatch; the HV
        ' routines run whenever it is unchecked.
        If Mode_LVSP.Checked = True Then
            AVR_ReadFuse_LV(HFuseByte, LFuseByte, EFuseByte, er)
        Else
            AVR_ReadFuse_HV(HFuseByte, LFuseByte, EFuseByte, er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadFuse)
        End If

        ' Shown unpadded and space-separated in high, low, extended order; Update repaints at once
        ' because the UI thread stays busy until the session ends.
        FuseRead.Text = (Convert.ToString(HFuseByte, 16)).ToUpper() + " "
        FuseRead.Text += (Convert.ToString(LFuseByte, 16)).ToUpper() + " "
        FuseRead.Text += (Convert.ToString(EFuseByte, 16)).ToUpper()
        FuseRead.Update()
    End Sub

    ' Write Fuse
    Private Sub Write_Fuse()
        Dim er As Int32

        Try
            ' Any parse failure (empty text, non-hex characters, a value above FF) becomes an
            ' AVR_RW_Exception, raised before anything is sent to the chip.
            HFuseByteW = Convert.ToByte(HFuse.Text, 16)
            LFuseByteW = Convert.ToByte(LFuse.Text, 16)
            EFuseByteW = Convert.ToByte(EFuse.Text, 16)
        Catch ex As Exception
            Throw New AVR_RW_Exception(My.Resources.ErrInputFuse)
        End Try
        ' Write Fuse High Limited
        If Mode_LVSP.Checked = True Then
            ' In low-voltage mode a high fuse below &H80 is refused before writing; the HV path
            ' applies no such limit.
            If HFuseByteW < &H80 Then
                Throw New AVR_RW_Exception(My.Resources.ErrHFuseLimit)
            End If
            AVR_WriteFuse_LV(HFuseByteW, LFuseByteW, EFuseByteW, er)
        Else
            AVR_WriteFuse_HV(HFuseByteW, LFuseByteW, EFuseByteW, er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrWriteFuse)
        End If
        ' Read Fuse
        If Mode_LVSP.Checked = True Then
            ' The written values are read back through the same mode and compared byte for byte;
            ' any mismatch clears the bar and fails the whole write session.
            AVR_ReadFuse_LV(HFuseByteR, LFuseByteR, EFuseByteR, er)
        Else
            AVR_ReadFuse_HV(HFuseByteR, LFuseByteR, EFuseByteR, er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadFuse)
        End If

        FuseRead.Text = (Convert.ToString(HFuseByteR, 16)).ToUpper() + " "
        FuseRead.Text += (Convert.ToString(LFuseByteR, 16)).ToUpper() + " "
        FuseRead.Text += (Convert.ToString(EFuseByteR, 16)).ToUpper()
        FuseRead.Update()

        If HFuseByteW = HFuseByteR And LFuseByteW = LFuseByteR And EFuseByteW = EFuseByteR Then
            ProgressBar_Fuse.Value = 100
        Else
            ProgressBar_Fuse.Value = 0
            Throw New AVR_RW_Exception(My.Resources.ErrFailWriteFuse)
        End If
    End Sub

    Private Sub Write_Flash()
        Dim er As Int32
        Dim i, j As Int32
        ' DType is the page size in words: ATmega88, ATtiny85 and OtherDevice8kB give 32,
        ' ATmega168 and ATmega328P give 64, OtherDevice2kB gives 16, and any other radio, such as
        ' OtherDevice16kB, gives 64.
        Dim DType As Byte

        Dim PageAdr As Int32

        ' Select Device type
        If ATmega88.Checked = True Or ATtiny85.Checked = True Or OtherDevice8kB.Checked = True Then
            DType = PageFlash8k
        ElseIf ATmega168.Checked = True Or ATmega328P.Checked = True Then
            DType = PageFlash16k
        ElseIf OtherDevice2kB.Checked = True Then
            DType = PageFlash2k
        ElseIf OtherDevice8kB.Checked = True Then
            DType = PageFlash8k
        Else
            DType = PageFlash16k
        End If

        ' AVR Erase
        If Mode_LVSP.Checked = True Then
            AVR_Erase_LV(er)
        Else
            AVR_Erase_HV(er)
        End If

        ' One whole-chip erase comes before all page writes; no page is erased on its own.
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrEraseAVR)
        End If
        ' read Flash File
        Read_HEXEEP_File(1, FileData, BgnAdr, EndAdr, er)
        ' Read_HEXEEP_File with FileType 1 has read FlashProgram into FileData and set BgnAdr and
        ' EndAdr to the first and last byte address covered by its data records.
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadFlashFile)
        End If
        ' IHEXファイルの最初と最後のアドレスからROW(PAGE)No及びROW(PAGE)内でのByteアドレスの算出
        BgnPageNum = BgnAdr \ (DType * 2)
        ' A page is DType words, i.e. DType * 2 bytes. With DType 64, BgnAdr 256 gives page 2 at
        ' word offset 0, and EndAdr 677 gives page 5 at word offset Round(338.5 - 320) = 18,
        ' because Math.Round rounds a half to even.
        EndPageNum = EndAdr \ (DType * 2)
        BgnPageAdr = Math.Round(BgnAdr / 2 - BgnPageNum * DType)
        EndPageAdr = Math.Round(EndAdr / 2 - EndPageNum * DType)
        ' Writeバッファに確認データをセット
        ' 全体を0xFFにした後、ファイルの内容を書き込む
        For i = 0 To EndPageNum - BgnPageNum
            For j = 0 To DType - 1

                ' Builds little-endian words: the even byte address is the low half and the next
                ' byte the high half. Bytes outside BgnAdr..EndAdr, such as the start of the first
                ' page or the tail of the last, become &HFF. With BgnAdr 256, page row 0 word 0
                ' covers bytes 256 and 257, giving FileData(0) + FileData(1) * &H100.
                LAdr = ((BgnPageNum + i) * DType + j) * 2
                HAdr = LAdr + 1

                If LAdr >= BgnAdr And LAdr <= EndAdr Then
                    WriteData(i, j) = (FileData(LAdr - BgnAdr))
                Else
                    WriteData(i, j) = &HFF
                End If
                If HAdr >= BgnAdr And HAdr <= EndAdr Then
                    WriteData(i, j) += (FileData(HAdr - BgnAdr) * &H100)
                Else
                    WriteData(i, j) += &HFF00
                End If
            Next
        Next
        ' プログラム実行
        ' Program
        For i = 0 To EndPageNum - BgnPageNum
            ' Each page row is copied into the shared WriteBuff that both writers read from;
            ' PageAdr is the word address of the page's first word, e.g. page 2 of 64-word pages
            ' starts at word &H80.
            For j = 0 To DType - 1
                WriteBuff(j) = WriteData(i, j)
            Next
            PageAdr = ((BgnPageNum + i) * DType)
            If Mode_LVSP.Checked = True Then
                AVR_WriteFlash_LV(PageAdr, DType, WriteBuff, er)
            Else
                AVR_WriteFlash_HV(PageAdr, DType, WriteBuff, er)
            End If
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrWriteFlash)
            End If

            ' 単純にProgramに1000ms × Pageかかる場合度だけの計算です。
            Bar = Round((i + 1) / ((EndPageNum - BgnPageNum) + 1) * 50)

            ' The write phase fills the first half of the bar: with 4 pages the first gives
            ' Round(12.5) = 12 and the last gives 50, which takes the Else branch. DoEvents lets
            ' the form repaint during the long loop and also lets other queued UI events run
            ' mid-session.
            If Bar < 50 Then
                Application.DoEvents()
                ProgressBar_Flash.Value = Bar
            Else
                ProgressBar_Flash.Value = 50
            End If
        Next
        ' Return No Operation Mode
        If Mode_LVSP.Checked = False Then
            ' In HV mode the no-operation command is sent once more after the last page, before
            ' the read-back starts; the LV path skips this step.
            AVR_LoadNoOperationCommand_HV(er)
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrWriteFlash)
            End If
        End If

        ' The read-back phase fills the second half of the bar. Only words whose high-byte address
        ' is at or below EndAdr are compared, so padding after the file's end is not checked,
        ' while padding before BgnAdr in the first page is compared against &HFFFF.
        For i = 0 To EndPageNum - BgnPageNum
            PageAdr = ((BgnPageNum + i) * DType)
            If Mode_LVSP.Checked = True Then
                AVR_ReadFlash_LV(PageAdr, DType, ReadBuff, er)
            Else
                AVR_ReadFlash_HV(PageAdr, DType, ReadBuff, er)
            End If
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrReadFlash)
            End If
            ' Compared Wrirevalue on Chip &  Flash Gile
            For j = 0 To DType - 1
                HAdr = ((BgnPageNum + i) * DType + j) * 2 + 1
                If HAdr <= EndAdr Then
                    If ReadBuff(j) <> WriteData(i, j) Then
                        Throw New AVR_RW_Exception(My.Resources.ErrFailWriteFlash)
                    End If
                End If
            Next

            ' With 4 pages, after the second page (i = 1) Bar is Round(50 + 0.5 * 50) = 75.
            Bar = Round((50 + ((i + 1) / ((EndPageNum - BgnPageNum) + 1)) * 50))
            If Bar < 100 Then
                Application.DoEvents()
                ProgressBar_Flash.Value = Bar
            Else
                ProgressBar_Flash.Value = 100
            End If

        Next

    End Sub
    Private Sub Write_EEP()
        Dim i As Int32
        Dim j As Int32

        Dim DType As Byte

        Dim PageAdr As Int32
        Dim er As Int32

        ' EEPROM pages are PageEEPROM bytes long and addressed by plain byte address, with no
        ' factor of two; each WriteData entry here holds one byte.
        DType = PageEEPROM

        ' read EEPROM File
        Read_HEXEEP_File(0, FileData, BgnAdr, EndAdr, er)
        ' FileType 0 read EEPROMData; a missing file or one without data records fails here,
        ' before anything is written to the EEPROM.
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadEEPROMFile)
        End If

        ' IHEXファイルの最初と最後のアドレスからROW(PAGE)No及びROW(PAGE)内でのByteアドレスの算出
        BgnPageNum = BgnAdr \ DType
        ' With BgnAdr 0 and EndAdr 9 this gives pages 0 to 2, i.e. 12 cells, of which cells 10 and
        ' 11 are padded with &HFF below.
        EndPageNum = EndAdr \ DType
        BgnPageAdr = BgnAdr - BgnPageNum * DType
        EndPageAdr = EndAdr - EndPageNum * DType
        ' Writeバッファに確認データをセット
        ' 全体を0xFFにした後、ファイルの内容を書き込む

        For i = 0 To EndPageNum - BgnPageNum
            For j = 0 To DType - 1
                ' Byte address in the EEPROM, with no factor of two as in flash.
                Adr = (((BgnPageNum + i) * DType) + j)
                If Adr >= BgnAdr And Adr <= EndAdr Then
                    WriteData(i, j) = (FileData(Adr - BgnAdr))
                Else
                    WriteData(i, j) = &HFF
                End If
            Next
        Next

        ' Writeバッファに確認データをセット
        ' 全体を0xFFにした後、ファイルの内容を書き込む

        For i = 0 To EndPageNum - BgnPageNum
            ' Each 4-byte page is staged in WriteBuff and written by its own call; the bar uses
            ' the same half-write, half-verify split as flash.
            For j = 0 To DType - 1
                WriteBuff(j) = WriteData(i, j)
            Next
            PageAdr = ((BgnPageNum + i) * DType)
            If Mode_LVSP.Checked = True Then
                AVR_WriteEEPROM_LV(PageAdr, DType, WriteBuff, er)
            Else
                AVR_WriteEEPROM_HV(PageAdr, DType, WriteBuff, er)
            End If
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrWriteEEPROM)
            End If

            ' 単純に毎ByteにProgramに1000ms × Pageかかる場合度だけの計算です。
            Bar = Round((i + 1) / ((EndPageNum - BgnPageNum) + 1) * 50)
            If Bar < 50 Then
                Application.DoEvents()
                ProgressBar_EEPROM.Value = Bar
            Else
                ProgressBar_EEPROM.Value = 50
            End If
        Next

        For i = 0 To EndPageNum - BgnPageNum
            PageAdr = ((BgnPageNum + i) * DType)
            If Mode_LVSP.Checked = True Then
                AVR_ReadEEPROM_LV(PageAdr, DType, ReadBuff, er)
            Else
                AVR_ReadEEPROM_HV(PageAdr, DType, ReadBuff, er)
            End If
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrReadEEPROM)
            End If

            ' Unlike flash, every cell of every page is compared, including the &HFF padding
            ' beyond EndAdr.
            For j = 0 To DType - 1
                If ReadBuff(j) <> WriteData(i, j) Then
                    Throw New AVR_RW_Exception(My.Resources.ErrFailWriteEEPROM)
                End If
            Next
            Bar = Round(50 + ((i + 1) / ((EndPageNum - BgnPageNum) + 1)) * 50)
            If Bar < 100 Then
                Application.DoEvents()
                ProgressBar_EEPROM.Value = Bar
            Else
                ProgressBar_EEPROM.Value = 100
            End If
        Next


    End Sub

    Private Sub Read_HEXEEP_File(ByVal FileType As Int32, ByRef Buff() As Byte, ByRef AdrBgn As Int32, ByRef AdrEnd As Int32, ByRef er As Int32)
        Dim filepath As String = ""
        Dim Fline As String
        Dim Adr As String
        Dim Data As String = "0"
        Dim strm1 As StreamReader
        Dim i, j As Int32
        Dim DataLength As Int32

        Try
            ' Open HEX file
            If FileType > 0 Then
                filepath = FirmwareFolder.Text + "\" + FlashProgram.Text
            Else
                filepath = FirmwareFolder.Text + "\" + EEPROMData.Text
            End If
            ' Stream read
            strm1 = New System.IO.StreamReader(filepath)
            ' Counting starts from zero; AdrEnd still being 0 marks that no data record has been
            ' taken yet.
            AdrBgn = 0
            AdrEnd = 0
            i = 0
            Do While strm1.Peek() > -1
                Fline = strm1.ReadLine
                ' Only Intel HEX data records are used: the line must start with ':' and carry
                ' record type 00 at characters 8 and 9, with the byte count at 2 to 3 and the
                ' 16-bit load address at 4 to 7. Other record types, including address-extension
                ' records, are skipped.
                If Mid(Fline, 1, 1) = ":" And Mid(Fline, 8, 2) = "00" Then
                    DataLength = Convert.ToInt32(Mid(Fline, 2, 2), 16)
                    Adr = Mid(Fline, 4, 4)

                    ' Only the first data record sets AdrBgn; later records' address fields are
                    ' not read and their bytes are appended straight after the previous ones, so
                    ' the image is handled as one contiguous block starting at the first address.
                    If AdrEnd = 0 Then
                        AdrBgn = Convert.ToInt32(Adr, 16)
                        AdrEnd = AdrBgn
                    End If

                    ' Data bytes start at character 10, two hex digits each, and the trailing
                    ' checksum is not read. For example ':0300000012AB34..' has count 3 and
                    ' address 0000 and yields 12, AB and 34, leaving AdrEnd at 3 before the final
                    ' decrement.
                    For j = 1 To DataLength
                        Data = Mid(Fline, 8 + j * 2, 2)
                        Buff(i) = Convert.ToByte(Data, 16)
                        i = i + 1
                        AdrEnd = AdrEnd + 1
                    Next
                End If
            Loop
            ' AdrEnd counted one past the last byte, so the decrement makes it inclusive; a file
            ' with no data records leaves it at -1, which is reported as ERR_Invalid.
            AdrEnd = AdrEnd - 1

            If AdrEnd < 0 Then
                er = ERR_Invalid
            Else
                er = ERR_Valid
            End If
            strm1.Close()
            strm1.Dispose()
        Catch ex As Exception
            er = ERR_Invalid
        Finally
            If strm1 IsNot Nothing Then strm1.Dispose()
        End Try


    End Sub
    ' AVR RW
    ' Common Port Block
    Private Sub AVR_Open()

        Dim er As Int32

        ' AVR Initialize    '
        If Mode_LVSP.Checked = True Then
            ' Both handlers call this right after FT232R_Open, and every chip read or write runs
            ' only after it succeeds.
            AVR_Enable_LV(er)
        Else
            AVR_Enter_HV(er)
        End If

        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrPrepairAVR)

        End If
    End Sub

    Private Sub AVR_Close()

        Dim er As Int32

        ' AVR Exit
        If Mode_LVSP.Checked = True Then
            ' Counterpart of AVR_Open, run just before FT232R_Close on the success path.
            AVR_Disable_LV(er)
        Else
            AVR_Exit_HV(er)
        End If

        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrCloseAVR)
        End If
    End Sub
    Private Sub FT232R_reset()
        Dim DeviceNumber As Int32
        Dim DeviceIndex As Int32
        Dim Tx_byte As Byte
        Dim En_byte As Byte


        ' Get no. of devices currently connected
        FT_Status = FT_GetNumberOfDevices(DeviceNumber, vbNullChar, FT_LIST_NUMBER_ONLY)
        If FT_Status <> FT_OK Then
            Exit Sub
        End If

        ' Opens each listed device by index, resets it, switches it to bit mode 0 and closes it; a
        ' failed step skips straight to the next index.
        For DeviceIndex = 0 To DeviceNumber - 1
            ' FT_Handle is overwritten on each pass, so the session's own handle has to be closed
            ' beforehand, as both catch blocks do.
            FT_Status = FT_OpenByIndex(DeviceIndex, FT_Handle)
            If FT_Status <> FT_OK Then
                Continue For
            End If
            FT_Status = FT_ResetDevice(FT_Handle)
            If FT_Status <> FT_OK Then
                Continue For
            End If
            Tx_byte = &HFF
            En_byte = &H0
            FT_Status = FT_SetBitMode(FT_Handle, Tx_byte, En_byte)
            If FT_Status <> FT_OK Then
                Continue For
            End If

            FT_Status = FT_Close(FT_Handle)
        Next

    End Sub
    ' FT232R Open
    Private Sub FT232R_Open()

        Dim Tx_byte As Byte
        Dim En_byte As Byte
        Dim BaudRate As Int32

        ' The serial number is the text chosen in FT232RL_Serial, as listed by
        ' FT232RL_Serial_Clicked.
        FT_Status = FT_OpenBySerialNumber(FT232RL_Serial.Text, FT_OPEN_BY_SERIAL_NUMBER, FT_Handle)

        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrOpenFT232RL)
        End If

        ' In the direction mask a set bit makes that pin an output: HV drives all eight pins,
        ' while LV's &HF1 leaves bits 1 to 3 as inputs, including MISO (bit 3), which AVR_WR_LV
        ' samples with &H8. Mode &H4 selects synchronous bit-bang.
        If Mode_HVSP.Checked = True Then
            Tx_byte = &HFF
        Else
            Tx_byte = &HF1
        End If
        En_byte = &H4
        FT_Status = FT_SetBitMode(FT_Handle, Tx_byte, En_byte)
        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrSetFT232RLMode)
        End If

        ' The baud rate sets how fast bit-bang samples are clocked out, so a slower setting
        ' stretches every waveform step and every polling loop.
        If Speed_High.Checked = True Then       'Override default baud rate with ultra fast rate
            BaudRate = 153600
        ElseIf Speed_Middle.Checked = True Then
            BaudRate = 38400
        Else
            BaudRate = 9600
        End If

        FT_Status = FT_SetBaudRate(FT_Handle, BaudRate)

        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrSetFT232RLSpeed)
        End If


    End Sub
    ' FT232R Close
    Private Sub FT232R_Close()


        Dim Tx_byte As Byte
        Dim En_byte As Byte

        ' Mode 0 takes the chip out of bit-bang mode before the handle is closed; either failure
        ' throws and leaves the handle for the caller's catch block to close.
        Tx_byte = &HFF
        En_byte = &H0
        FT_Status = FT_SetBitMode(FT_Handle, Tx_byte, En_byte)
        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrSetFT232RLMode)
        End If
        FT_Status = FT_Close(FT_Handle)
        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrCloseFT232RL)
        End If

    End Sub

    ' AVR RW
    ' Low Voice Mode Signature Read
    Private Sub AVR_ReadSignature_LV(ByRef Sigbyte() As Byte, ByRef er As Int32)

        Dim WR(0 To 3) As Byte
        Dim RR(0 To 3) As Byte
        Dim AVR_Ready As Int32
        Dim i As Int32


        WR(0) = &H30
        WR(1) = &H0
        WR(2) = &H0
        WR(3) = &H0

        ' Every LV command routine first polls AVR_Busy_LV and treats a timeout the same as a
        ' transfer error.
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If
        ' Reads the three signature bytes by setting WR(2) to 0, 1 and 2 in turn; the fourth byte
        ' of each reply goes to Sigbyte(1) to Sigbyte(3).
        For i = 1 To 3
            WR(2) = i - 1
            AVR_WR_LV(4, WR, RR, er)
            If er <> ERR_Valid Then
                Exit Sub
            End If
            Sigbyte(i) = RR(3)
        Next

        er = ERR_Valid

    End Sub
    ' Low Voice Mode Fuse Read
    Private Sub AVR_ReadFuse_LV(ByRef HFuseByte As Byte, ByRef LFuseByte As Byte, ByRef EFuseByte As Byte, ByRef er As Int32)
        Dim WRH(0 To 3) As Byte
        Dim WRL(0 To 3) As Byte
        Dim WRE(0 To 3) As Byte
        Dim RR(0 To 3) As Byte
        Dim AVR_Ready As Int32

        ' Three 4-byte read commands, one per fuse, with each fuse value in the fourth reply byte;
        ' they run in sequence and stop at the first failed transfer, leaving er from that
        ' transfer.
        WRH(0) = &H58
        WRH(1) = &H8
        WRH(2) = &H0
        WRH(3) = &H0
        WRL(0) = &H50
        WRL(1) = &H0
        WRL(2) = &H0
        WRL(3) = &H0
        WRE(0) = &H50
        WRE(1) = &H8
        WRE(2) = &H0
        WRE(3) = &H0

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If

        AVR_WR_LV(4, WRH, RR, er)
        If er = ERR_Valid Then
            HFuseByte = RR(3)
            AVR_Ready = AVR_Is_Busy
            While (AVR_Ready <> AVR_Is_Busy)
                AVR_Busy_LV(AVR_Ready, er)
                Threading.Thread.Sleep(20)
            End While

            AVR_WR_LV(4, WRL, RR, er)
            If er = ERR_Valid Then
                LFuseByte = RR(3)
                AVR_Ready = AVR_Is_Busy
                While (AVR_Ready <> AVR_Is_Busy)
                    AVR_Busy_LV(AVR_Ready, er)
                    Threading.Thread.Sleep(20)
                End While

                AVR_WR_LV(4, WRE, RR, er)
                If er = ERR_Valid Then
                    EFuseByte = RR(3)
                    er = ERR_Valid
                    Exit Sub
                End If
            End If
        End If
        Return
    End Sub
    ' Low Voice Mode Fuse Write
    Private Sub AVR_WriteFuse_LV(ByVal HFuseByte As Byte, ByVal LFuseByte As Byte, ByVal EFuseByte As Byte, ByRef er As Int32)
        Dim WRH(0 To 3) As Byte
        Dim WRL(0 To 3) As Byte
        Dim WRE(0 To 3) As Byte
        Dim RR(0 To 3) As Byte
        Dim AVR_Ready As Int32


        ' Same layout for writes: the command bytes differ per fuse, and the new value is placed
        ' in byte 3 just before that command is sent.
        WRH(0) = &HAC
        WRH(1) = &HA8
        WRH(2) = &H0
        WRH(3) = &H0
        WRL(0) = &HAC
        WRL(1) = &HA0
        WRL(2) = &H0
        WRL(3) = &H0
        WRE(0) = &HAC
        WRE(1) = &HA4
        WRE(2) = &H0
        WRE(3) = &H0

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If

        WRH(3) = HFuseByte
        AVR_WR_LV(4, WRH, RR, er)
        If er = ERR_Valid Then
            ' Seeding AVR_Ready with busy makes the wait run at least once; it then polls until
            ' the chip stops reporting busy or a poll fails, sleeping 20 ms between polls, and
            ' each AVR_Busy_LV call can itself poll up to 100 times.
            AVR_Ready = AVR_Is_Busy
            While (AVR_Ready = AVR_Is_Busy And er = ERR_Valid)
                AVR_Busy_LV(AVR_Ready, er)
                Threading.Thread.Sleep(20)
            End While

            WRL(3) = LFuseByte
            AVR_WR_LV(4, WRL, RR, er)
            If er = ERR_Valid Then
                AVR_Ready = AVR_Is_Busy
                While (AVR_Ready = AVR_Is_Busy And er = ERR_Valid)
                    AVR_Busy_LV(AVR_Ready, er)
                    Threading.Thread.Sleep(20)
                End While

                WRE(3) = EFuseByte
                AVR_WR_LV(4, WRE, RR, er)
                If er = ERR_Valid Then
                    er = ERR_Valid
                    Exit Sub
                End If
            End If
        End If
        Return
    End Sub
    ' Low Voice Flash Erase
    Private Sub AVR_Erase_LV(ByRef er As Int32)

        Dim WR(0 To 3) As Byte
        Dim RR(0 To 3) As Byte
        Dim AVR_Ready As Int32

        ' Only issues the erase command; completion is awaited by the AVR_Busy_LV poll at the
        ' start of the next LV operation, such as the first AVR_WriteFlash_LV call.
        WR(0) = &HAC
        WR(1) = &H80
        WR(2) = &H0
        WR(3) = &H0


        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If

        AVR_WR_LV(4, WR, RR, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        er = ERR_Valid

    End Sub

    ' Low Voice Flash Read
    Private Sub AVR_ReadFlash_LV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef ReadBuff() As Int32, ByRef er As Int32)

        Dim WR(0 To 3) As Byte
        Dim RR(0 To 3) As Byte
        Dim i, j, ReadAdr As Int32
        Dim SDI As Int32
        Dim SDO As Byte
        Dim ins(0 To 9000) As Byte
        Dim data(0 To 9000) As Byte
        Dim DataCnt As Int32
        Dim AVR_Ready As Int32

        DataCnt = 0
        ' Two read commands per word (first byte &H20, then &H28, same word address) are appended
        ' to one ins buffer. AVR_Instruction_LV advances DataCnt by 64 per command, so a 64-word
        ' page needs 8192 samples plus the trailing byte, within the 9001-slot buffer.
        For i = 0 To PageLength - 1
            ReadAdr = (PageAdr) + i
            WR(0) = &H20
            ' WR(1) and WR(2) carry the high and low bytes of the word address; for a 64-word page
            ' starting at word &H80 they run from 00 80 to 00 BF.
            WR(1) = (ReadAdr >> 8) And &HFF
            WR(2) = (ReadAdr) And &HFF
            WR(3) = &H0

            AVR_Instruction_LV(4, WR, ins, DataCnt, er)

            WR(0) = &H28
            WR(1) = (ReadAdr >> 8) And &HFF
            WR(2) = (ReadAdr) And &HFF
            WR(3) = &H0

            AVR_Instruction_LV(4, WR, ins, DataCnt, er)
        Next
        ' The extra idle byte gives the last bit of the last command a sample slot, because each
        ' bit is read one clock pair after it was sent.
        ins(DataCnt) = &H1F
        DataCnt += 1
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If
        AVR_Output_HV(ins, data, DataCnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        ' Input Data
        DataCnt = 0
        ' Each reply byte skips the first three bytes of its command (&H30 = 48 samples), then
        ' takes bit 3 (&H8, MISO) from every second sample to build the fourth reply byte, most
        ' significant bit first. RR(0) comes from the &H20 command and RR(1) from the &H28
        ' command, joined as RR(1) * &H100 + RR(0), the layout Write_Flash builds.
        For i = 0 To PageLength - 1
            For j = 0 To 1
                DataCnt += &H30
                RR(j) = 0
                For SDI = 0 To 7
                    DataCnt += &H2
                    If (data(DataCnt) And &H8) <> 0 Then
                        SDO = 1
                    Else
                        SDO = 0
                    End If
                    RR(j) = (RR(j) << 1) + SDO
                Next
            Next
            ReadBuff(i) = RR(1) * &H100 + RR(0)
        Next

        er = ERR_Valid
    End Sub
    ' LVSP Mode Write Flash
    Private Sub AVR_WriteFlash_LV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)
        Dim i As Int32
        Dim WR(0 To 3) As Byte
        Dim AVR_Ready As Int32
        Dim ins(0 To 9000) As Byte
        Dim data(0 To 9000) As Byte
        Dim DataCnt As Int32

        DataCnt = 0

        ' Loads the page buffer word by word: for word i, one command with the low byte and one
        ' with the high byte, both addressed by the in-page index i in WR(2), which stays at most
        ' 63 and fits the Byte. The &H4C command below then addresses the whole page by its word
        ' address.
        For i = 0 To PageLength - 1
            WR(0) = &H40
            WR(1) = &H0
            WR(2) = i
            WR(3) = WriteBuff(i) And &HFF
            AVR_Instruction_LV(4, WR, ins, DataCnt, er)

            WR(0) = &H48
            WR(1) = &H0
            WR(2) = i
            WR(3) = (WriteBuff(i) >> 8) And &HFF
            AVR_Instruction_LV(4, WR, ins, DataCnt, er)
        Next
        ins(DataCnt) = &H1F
        DataCnt += 1
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If
        AVR_Output_HV(ins, data, DataCnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Write FLASH
        DataCnt = 0
        WR(0) = &H4C  ' Program
        ' The commit is a separate transfer sent after a second busy poll, and the routine's er is
        ' whatever that final output returns.
        WR(1) = (PageAdr >> 8) And &HFF
        WR(2) = (PageAdr) And &HFF
        WR(3) = &H0

        AVR_Instruction_LV(4, WR, ins, DataCnt, er)
        ins(DataCnt) = &H1F
        DataCnt += 1

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If

        AVR_Output_LV(ins, data, DataCnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
    End Sub
    ' Low Voice EEPROM Read
    Private Sub AVR_ReadEEPROM_LV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef ReadBuff() As Int32, ByRef er As Int32)

        Dim WR(0 To 3) As Byte
        Dim RR(0 To 3) As Byte
        Dim SDI, ReadAdr, i As Int32
        Dim SDO As Byte
        Dim ins(0 To 9000) As Byte
        Dim data(0 To 9000) As Byte
        Dim DataCnt As Int32
        Dim AVR_Ready As Int32

        DataCnt = 0
        ' One command per byte, so each byte of the page costs 64 samples; the loop below decodes
        ' the fourth reply byte of each command the same way as the flash reader.
        For i = 0 To PageLength - 1
            ReadAdr = (PageAdr) + i
            WR(0) = &HA0
            WR(1) = (ReadAdr >> 8) And &HFF
            WR(2) = (ReadAdr) And &HFF
            WR(3) = &H0

            AVR_Instruction_LV(4, WR, ins, DataCnt, er)
        Next
        ins(DataCnt) = &H1F
        DataCnt += 1
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If
        AVR_Output_HV(ins, data, DataCnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        ' Input Data
        DataCnt = 0
        ' Byte i's reply starts at 64 * i; adding 48 reaches its fourth command byte, and the
        ' eight reads land at offsets 50 to 64.
        For i = 0 To PageLength - 1
            DataCnt = DataCnt + &H30
            RR(0) = 0
            For SDI = 0 To 7
                DataCnt = DataCnt + &H2
                If (data(DataCnt) And &H8) <> 0 Then
                    SDO = 1
                Else
                    SDO = 0
                End If
                RR(0) = (RR(0) << 1) + SDO
            Next
            ReadBuff(i) = RR(0)
        Next

        er = ERR_Valid
    End Sub
    ' LVSP Mode Write EEPROM
    Private Sub AVR_WriteEEPROM_LV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)
        Dim i As Int32
        Dim WR(0 To 3) As Byte
        Dim AVR_Ready As Int32
        Dim ins(0 To 9000) As Byte
        Dim data(0 To 9000) As Byte
        Dim DataCnt As Int32

        DataCnt = 0

        ' Loads PageLength bytes by in-page index, then commits them with the &HC2 command and the
        ' page's byte address; only the low 8 bits of each WriteBuff entry are sent.
        For i = 0 To PageLength - 1
            WR(0) = &HC1
            WR(1) = &H0
            WR(2) = i
            WR(3) = WriteBuff(i) And &HFF
            AVR_Instruction_LV(4, WR, ins, DataCnt, er)
        Next
        ins(DataCnt) = &H1F
        DataCnt = DataCnt + 1
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If
        AVR_Output_HV(ins, data, DataCnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Write EEPROM
        DataCnt = 0
        WR(0) = &HC2   ' Program
        WR(1) = (PageAdr >> 8) And &HFF
        WR(2) = (PageAdr) And &HFF
        WR(3) = &H0

        AVR_Instruction_LV(4, WR, ins, DataCnt, er)
        ins(DataCnt) = &H1F
        DataCnt += 1

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Exit Sub
        End If

        AVR_Output_LV(ins, data, DataCnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
    End Sub
    'Low Voice  Mode Enable Disable

    ' Low Voice Mode Enable
    Private Sub AVR_Enable_LV(ByRef er As Int32)
        Dim Tx(0 To 1) As Byte
        Dim l As Int32
        Dim f As Int32

        l = 1
        Dim WR(0 To 3) As Byte
        Dim RR(0 To 3) As Byte


        ' 22ms以上　　SDIとSDOをGNDに短絡 SDIはPC3 SDOはPC5*)    
        Tx(0) = &B1011110
        ' Each step writes one whole-port byte and waits 20 ms; f receives the count written, but
        ' only the returned status decides success.
        FT_Status = FT_Write(FT_Handle, Tx, l, f)
        ' FT_Status is compared with ERR_Valid, which has the same value 0 as FT_OK.
        If FT_Status <> ERR_Valid Then
            er = ERR_Invalid
            Exit Sub
        End If

        Threading.Thread.Sleep(20)

        'インコンシステント
        Tx(0) = &H5F
        FT_Status = FT_Write(FT_Handle, Tx, l, f)

        If FT_Status <> ERR_Valid Then
            er = ERR_Invalid
            Exit Sub
        End If

        Threading.Thread.Sleep(20)

        'Reset Low RST-Pin
        Tx(0) = &HDF
        FT_Status = FT_Write(FT_Handle, Tx, l, f)
        If FT_Status <> ERR_Valid Then
            er = ERR_Invalid
            Exit Sub
        End If

        Threading.Thread.Sleep(20)

        'Set high RST-Pin
        Tx(0) = &H5F
        FT_Status = FT_Write(FT_Handle, Tx, l, f)
        If FT_Status <> ERR_Valid Then
            er = ERR_Invalid
            Exit Sub
        End If

        Threading.Thread.Sleep(20)
        ' Write Enable
        WR(0) = &HAC
        WR(1) = &H53
        WR(2) = &H0
        WR(3) = &H0

        ' The programming-enable command is sent last; success needs both a good transfer and a
        ' fourth reply byte equal to WR(2), which is 0 here.
        AVR_WR_LV(4, WR, RR, er)

        If ((RR(3) <> WR(2)) Or (er <> ERR_Valid)) Then
            er = ERR_Invalid
            Exit Sub
        End If

        Threading.Thread.Sleep(20)

        er = ERR_Valid
    End Sub
    ' Low Voice Mode Disable
    Private Sub AVR_Disable_LV(ByRef er As Int32)
        Dim Tx(0 To 1) As Byte
        Dim l As Int32
        Dim f As Int32

        l = 1
        'Set high RST-Pin     
        Tx(0) = &HFF
        ' Drives every pin high in one write and waits 20 ms; leaving bit-bang mode is left to
        ' FT232R_Close.
        FT_Status = FT_Write(FT_Handle, Tx, l, f)
        If FT_Status <> ERR_Valid Then
            er = ERR_Invalid
            Exit Sub
        End If

        Threading.Thread.Sleep(20)

        er = ERR_Valid
    End Sub

    ' Busy Check
    Private Sub AVR_Busy_LV(ByRef AVR_Ready As Int32, ByRef er As Int32)
        ' Polls up to 100 times, about 1 ms apart. The device is ready when bit 0 of the last
        ' returned byte is clear. A timeout reports AVR_Is_Busy with er still valid, so callers
        ' must test both values.
        Dim TimeOut As Int32
        Dim WR(0 To 3) As Byte
        Dim RR(0 To 3) As Byte

        TimeOut = 100
        WR(0) = &HF0
        WR(1) = &H0
        WR(2) = &H0
        WR(3) = &H0

        While TimeOut > 0
            AVR_WR_LV(4, WR, RR, er)
            If er <> ERR_Valid Then
                AVR_Ready = AVR_Is_Busy
                er = ERR_Invalid
                Exit Sub
            End If

            If (RR(3) And &H1) = 0 Then
                AVR_Ready = AVR_Is_Ready
                er = ERR_Valid
                Exit Sub
            End If
            TimeOut -= 1
            Threading.Thread.Sleep(1)
        End While

        AVR_Ready = AVR_Is_Busy
        er = ERR_Valid
    End Sub

    Private Sub AVR_WR_LV(ByVal num As Int32, ByRef Din() As Byte, ByRef Dout() As Byte, ByRef er As Int32)
        ' Instruction
        Dim SDO As Byte
        Dim i, j, Cnt As Int32
        Dim ins(0 To 150) As Byte
        Dim data(0 To 150) As Byte

        Cnt = 0
        ' Builds 16 samples per command byte (num bytes give 16 * num samples), then appends one
        ' idle &H1F byte.
        AVR_Instruction_LV(num, Din, ins, Cnt, er)

        ' The idle byte gives the final bit its sample: the reads below start at index 2 and step
        ' by 2, so for num 4 they cover indexes 2 to 64, and index 64 is this byte.
        ins(Cnt) = &H1F
        Cnt += 1
        AVR_Output_LV(ins, data, Cnt, er)
        If er = ERR_Valid Then
            Cnt = 0
            ' Each reply bit is bit 3 (&H8, MISO) of the sample one clock pair after that bit was
            ' sent, shifted into Dout(j) most significant bit first. If the output fails, Dout
            ' keeps its previous contents and er reports the failure.
            For j = 0 To num - 1
                Dout(j) = &H0
                For i = 7 To 0 Step -1
                    Cnt += &H2
                    If (data(Cnt) And &H8) <> 0 Then
                        SDO = 1
                    Else
                        SDO = 0
                    End If
                    Dout(j) = (Dout(j) << 1) + SDO

                Next
            Next
            er = ERR_Valid
        End If
    End Sub
    ' Low Voice Mode Insrtuction
    Private Sub AVR_Instruction_LV(ByVal num As Int32, ByRef BW() As Byte, ByRef WriteBytes() As Byte, ByRef NumberOfBytes As Int32, ByRef er As Int32)

        Dim SDI As Int32
        Dim i As Int32
        Dim ins As Byte
        Dim SII_SCI As Byte

        SII_SCI = &H1F      ' SII=1 / SCI=1 FASTHARD / PIC  = First SCI
        ' Bit 4 (&H10) of the idle pattern is kept only on the first byte of each 4-byte command
        ' (i Mod 4 = 0) and cleared on the other three.
        For i = 0 To num - 1
            If (i Mod 4 = 0) Then
                ins = SII_SCI And &HFF
            Else
                ins = SII_SCI And Not &H10
            End If

            ' Each bit becomes two samples: the first carries the data bit on &H40 (MOSI) with the
            ' clock low, the second repeats it with &H20 (SCK) added, so the data is steady before
            ' the clock rises. Bytes go out most significant bit first.
            For SDI = 7 To 0 Step -1
                If BW(i) And CByte(1 << SDI) Then
                    WriteBytes(NumberOfBytes) = ins Or &H40
                Else
                    WriteBytes(NumberOfBytes) = ins
                End If
                WriteBytes(NumberOfBytes + 1) = WriteBytes(NumberOfBytes) Or &H20       ' SCI=1
                NumberOfBytes = NumberOfBytes + 2
            Next
        Next
        er = ERR_Valid
    End Sub
    ''' <summary>
    ''' Discards stale data in both directions, writes NB bytes and reads NB sampled bytes back into
    ''' RB; unlike AVR_Output_HV it does not check the byte counts.
    ''' </summary>
    Private Sub AVR_Output_LV(ByRef WB() As Byte, ByRef RB() As Byte, NB As Int32, ByRef er As Int32)
        FT_Status = FT_Purge(FT_Handle, FT_PURGE_RX Or FT_PURGE_TX)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If

        Dim BytesWritten As Int32
        Dim BytesRead As Int32

        FT_Status = FT_Write(FT_Handle, WB, NB, BytesWritten)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If

        FT_Status = FT_Read(FT_Handle, RB, NB, BytesRead)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If
        er = ERR_Valid
    End Sub
    ' High Voice Signature Read
    Private Sub AVR_ReadSignature_HV(ByRef Sigbyte() As Byte, ByRef er As Int32)
        Dim Ins(0 To 3) As Byte
        Dim Iin(0 To 3) As Byte      ' SDI
        Dim RR(0 To 3) As Byte      ' return data
        Dim j As Int32

        ' Each HV frame pairs a byte on the data line (Ins, bit &H40) with a byte on the
        ' instruction line (Iin, bit &H8); four frames are sent, Ins(1) selects which signature
        ' byte is read, and the byte comes back as the reply to the fourth frame.
        Ins(0) = &H8
        Ins(1) = &H0
        Ins(2) = &H0
        Ins(3) = &H0

        Iin(0) = &H4C
        Iin(1) = &HC
        Iin(2) = 104    ' 0x68
        Iin(3) = 108    ' 0x6C

        For j = 1 To 3
            Ins(1) = j - 1
            AVR_WR_HV(4, Ins, Iin, RR, er)
            If er <> ERR_Valid Then
                er = ERR_Invalid
                Exit Sub
            End If
            Sigbyte(j) = RR(3)
        Next
        er = ERR_Valid
    End Sub


    ' High Voice Fuse Read
    Private Sub AVR_ReadFuse_HV(ByRef HFuseByte As Byte, ByRef LFuseByte As Byte, ByRef EFuseByte As Byte, ByRef er As Int32)
        Dim Ins(0 To 2) As Byte
        Dim Iinh(0 To 2) As Byte
        Dim Iinl(0 To 2) As Byte
        Dim Iine(0 To 2) As Byte
        Dim RR(0 To 2) As Byte

        ' Three 3-frame reads share the same Ins bytes and differ only in their Iin pattern; each
        ' fuse value is the reply to the third frame, RR(2), and the chain stops at the first
        ' failed transfer.
        Ins(0) = &H4
        Ins(1) = &H0
        Ins(2) = &H0

        Iinh(0) = &H4C
        Iinh(1) = &H7A
        Iinh(2) = &H7E

        Iinl(0) = &H4C
        Iinl(1) = &H68
        Iinl(2) = &H6C

        Iine(0) = &H4C
        Iine(1) = &H6A
        Iine(2) = &H6E

        AVR_WR_HV(3, Ins, Iinh, RR, er)
        If er = ERR_Valid Then
            HFuseByte = RR(2)
            AVR_WR_HV(3, Ins, Iinl, RR, er)
            If er = ERR_Valid Then
                LFuseByte = RR(2)
                AVR_WR_HV(3, Ins, Iine, RR, er)
                If er = ERR_Valid Then
                    EFuseByte = RR(2)
                    er = ERR_Valid
                    Exit Sub
                End If
            End If
        End If
        Return

    End Sub

    ' High Voice Fuse Write
    Private Sub AVR_WriteFuse_HV(ByVal HFuseByte As Byte, ByVal LFuseByte As Byte, ByVal EFuseByte As Byte, ByRef er As Int32)
        Dim Ins(0 To 3) As Byte
        Dim Iinh(0 To 3) As Byte
        Dim Iinl(0 To 3) As Byte
        Dim Iine(0 To 3) As Byte
        Dim RR(0 To 3) As Byte


        ' Four frames per fuse with the new value in the second data byte, Ins(1); after each
        ' fuse, AVR_SDO_Wait_HV waits for SDO to go high before the next fuse is sent.
        Ins(0) = &H40
        Ins(1) = &H0
        Ins(2) = &H0
        Ins(3) = &H0

        Iinh(0) = &H4C
        Iinh(1) = &H2C
        Iinh(2) = &H74
        Iinh(3) = &H7C

        Iinl(0) = &H4C
        Iinl(1) = &H2C
        Iinl(2) = &H64
        Iinl(3) = &H6C

        Iine(0) = &H4C
        Iine(1) = &H2C
        Iine(2) = &H66
        Iine(3) = &H6E

        Ins(1) = HFuseByte
        AVR_WR_HV(4, Ins, Iinh, RR, er)

        If er = ERR_Valid Then
            AVR_SDO_Wait_HV(er)

            If er = ERR_Valid Then
                Ins(1) = LFuseByte

                AVR_WR_HV(4, Ins, Iinl, RR, er)

                If er = ERR_Valid Then
                    AVR_SDO_Wait_HV(er)

                    If er = ERR_Valid Then
                        Ins(1) = EFuseByte
                        AVR_WR_HV(4, Ins, Iine, RR, er)

                        If er = ERR_Valid Then
                            AVR_SDO_Wait_HV(er)
                            If er = ERR_Valid Then
                                er = ERR_Valid
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return
    End Sub

    Private Sub AVR_Erase_HV(ByRef er As Int32)


        Dim Ins(0 To 2) As Byte
        Dim Iin(0 To 2) As Byte
        Dim RR(0 To 2) As Byte

        ' Three frames, then a wait on SDO, so unlike the LV erase this call returns only after
        ' SDO goes high or the wait gives up.
        Ins(0) = &H80
        Ins(1) = &H0
        Ins(2) = &H0

        Iin(0) = &H4C
        Iin(1) = &H64
        Iin(2) = &H6C

        AVR_WR_HV(3, Ins, Iin, RR, er)
        If er = ERR_Valid Then
            AVR_SDO_Wait_HV(er)
        End If

    End Sub

    Private Sub AVR_WriteFlash_HV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)

        Dim PageAdrH As Byte
        Dim PageAdrL As Byte

        ' The page's word address is split into bytes: the low byte feeds the per-word address
        ' frames and the high byte the program-page frame.
        PageAdrH = (PageAdr >> 8) And &HFF
        PageAdrL = (PageAdr) And &HFF


        ' Command, buffer load, program, then no-operation; each step returns early on error,
        ' leaving er from the failing step.
        AVR_LoadWriteFlashCommand_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_LoadFlashPageBuffer_HV(PageLength, PageAdrH, PageAdrL, WriteBuff, er)

        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_ProgramFlashPage_HV(PageAdrH, er)

        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' No Operation(Normal Mode)return
        AVR_LoadNoOperationCommand_HV(er)

    End Sub

    ' High Voice Mode Read Flash at PageAdr
    Private Sub AVR_ReadFlash_HV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef ReadBuff() As Int32, ByRef er As Int32)
        Dim PageAdrH As Byte
        Dim PageAdrL As Byte

        PageAdrH = (PageAdr >> 8) And &HFF
        PageAdrL = (PageAdr) And &HFF

        ' Loads the read-flash command once, then reads the whole page in a single transfer.
        AVR_LoadReadFlashCommand_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_ReadFlashLowAndHighBytes_HV(PageLength, PageAdrH, PageAdrL, ReadBuff, er)

    End Sub
    ' High Voice Mode Write EEPROM at PageAdr
    Private Sub AVR_WriteEEPROM_HV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)

        Dim PageAdrH As Byte
        Dim PageAdrL As Byte

        PageAdrH = (PageAdr >> 8) And &HFF
        PageAdrL = (PageAdr) And &HFF

        ' Same four steps as AVR_WriteFlash_HV, using the EEPROM command, buffer and program
        ' routines.
        AVR_LoadWriteEEPROMCommand_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_LoadEEPROMPageBuffer_HV(PageLength, PageAdrH, PageAdrL, WriteBuff, er)

        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_ProgramEEPROMPage_HV(PageAdrH, er)

        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' No Operation(Normal Mode)return
        AVR_LoadNoOperationCommand_HV(er)

    End Sub

    ' High Voice Mode Read EEPROM at PageAdr
    Private Sub AVR_ReadEEPROM_HV(ByVal PageAdr As Int32, ByVal PageLength As Byte, ByRef ReadBuff() As Int32, ByRef er As Int32)
        Dim PageAdrH As Byte
        Dim PageAdrL As Byte

        PageAdrH = (PageAdr >> 8) And &HFF
        PageAdrL = (PageAdr) And &HFF

        ' Loads the read-EEPROM command once, then reads every byte of the page in one transfer.
        AVR_LoadReadEEPROMCommand_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_ReadEEPROMByte_HV(PageLength, PageAdrH, PageAdrL, ReadBuff, er)

    End Sub

    Private Sub AVR_LoadWriteFlashCommand_HV(ByRef er As Int32)
        Dim Ins(0 To 0) As Byte
        Dim Iin(0 To 0) As Byte
        Dim RR(0 To 0) As Byte


        Ins(0) = &H10

        Iin(0) = 76

        AVR_WR_HV(1, Ins, Iin, RR, er)
        Return

    End Sub


    Private Sub AVR_LoadFlashPageBuffer_HV(ByVal PageLength As Int32, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)
        Dim k As Byte
        Dim i As Int32
        Dim WriteHBt As Byte
        Dim WriteLBt As Byte

        Dim Ins(0 To 4) As Byte
        Dim Iin(0 To 4) As Byte
        Dim PageIns(0 To 320) As Byte
        Dim PageIin(0 To 320) As Byte
        Dim data(0 To 320) As Byte

        Iin(0) = &HC
        Iin(1) = 44 ' 2C
        Iin(2) = 60 ' 3C
        Iin(3) = 125 '7D
        Iin(4) = 124  '7C

        ' Five frames per word: in-page low address, low data byte, high data byte, and two frames
        ' whose data bytes come from Ins(3) and Ins(4), left at their default 0. For 64 words that
        ' is 320 frames, filling indexes 0 to 319 of the 321-slot arrays.
        For k = 0 To PageLength - 1
            WriteHBt = (WriteBuff(k) >> 8) And &HFF
            WriteLBt = WriteBuff(k) And &HFF

            ' PageAdr is a multiple of the page size, so LowAdr + k stays within a byte, e.g. &HC0
            ' + 63 = &HFF for the last 64-word page of a 256-word block.
            PageIns(k * 5 + 0) = LowAdr + k
            PageIin(k * 5 + 0) = Iin(0)

            PageIns(k * 5 + 1) = WriteLBt
            PageIin(k * 5 + 1) = Iin(1)

            PageIns(k * 5 + 2) = WriteHBt
            PageIin(k * 5 + 2) = Iin(2)

            PageIns(k * 5 + 3) = Ins(3)
            PageIin(k * 5 + 3) = Iin(3)

            PageIns(k * 5 + 4) = Ins(4)
            PageIin(k * 5 + 4) = Iin(4)
        Next
        i = PageLength * 5
        ' AVR_WR_HV expands 320 frames into 7040 samples, within its 9001-slot buffers.
        AVR_WR_HV(i, PageIns, PageIin, data, er)
        Return
    End Sub

    Private Sub AVR_ProgramFlashPage_HV(ByVal HighAdr As Byte, ByRef er As Int32)

        Dim Ins(0 To 2) As Byte
        Dim Iin(0 To 2) As Byte
        Dim RR(0 To 2) As Byte


        ' The page's high address byte goes in the first frame and the other two frames send zero
        ' data bytes; AVR_SDO_Wait_HV then waits for SDO to go high.
        Ins(0) = HighAdr
        Iin(0) = &H1C
        Iin(1) = &H64 ' M0-PA0 M4-PA4
        Iin(2) = &H6C ' M0-PA0 M4-PA4

        AVR_WR_HV(3, Ins, Iin, RR, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_SDO_Wait_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        Return
    End Sub

    Private Sub AVR_LoadReadFlashCommand_HV(ByRef er As Int32)

        Dim Ins(0 To 0) As Byte
        Dim Iin(0 To 0) As Byte
        Dim RR(0 To 0) As Byte

        Ins(0) = &H2
        Iin(0) = &H4C

        AVR_WR_HV(1, Ins, Iin, RR, er)
        Return

    End Sub

    Private Sub AVR_ReadFlashLowAndHighBytes_HV(ByVal PageLength As Int32, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef ReadBuff() As Int32, ByRef er As Int32)
        Dim k As Byte
        Dim i As Int32

        Dim Ins(0 To 5) As Byte
        Dim Iin(0 To 5) As Byte
        Dim ReadHBt As Byte
        Dim ReadLBt As Byte
        Dim PageIns(0 To 400) As Byte
        Dim PageIin(0 To 400) As Byte
        Dim result_data(0 To 400) As Byte


        Iin(0) = &HC
        Iin(1) = &H1C ' M0-PA0 M4-PA4 for input phase
        Iin(2) = 104  '&H68 'Low byte read: PC=0, BS=0, Oe=0
        Iin(3) = &H6C 'Low byte write
        Iin(4) = &H78 'High byte read: PC=0, BS=1, Oe=0
        Iin(5) = &H7C 'High byte write

        ' Six frames per word: low address, high address, then a low-byte pair and a high-byte
        ' pair, with the value taken from the second frame of each pair (k * 6 + 3 low, k * 6 + 5
        ' high). 64 words make 384 frames, within the 401-slot arrays, and 8448 samples in
        ' AVR_WR_HV.
        For k = 0 To PageLength - 1
            PageIns(k * 6 + 0) = LowAdr + k
            PageIin(k * 6 + 0) = Iin(0)

            PageIns(k * 6 + 1) = HighAdr
            PageIin(k * 6 + 1) = Iin(1)

            PageIns(k * 6 + 2) = Ins(2)         ' Low Read
            PageIin(k * 6 + 2) = Iin(2)

            PageIns(k * 6 + 3) = Ins(3)
            PageIin(k * 6 + 3) = Iin(3)

            PageIns(k * 6 + 4) = Ins(4)         ' High Read
            PageIin(k * 6 + 4) = Iin(4)

            PageIns(k * 6 + 5) = Ins(5)
            PageIin(k * 6 + 5) = Iin(5)

        Next
        i = PageLength * 6
        'Bus Write / Read
        AVR_WR_HV(i, PageIns, PageIin, result_data, er)
        ' Return Data
        If er = ERR_Valid Then

            For k = 0 To PageLength - 1
                ReadHBt = result_data(k * 6 + 5)
                ReadLBt = result_data(k * 6 + 3)
                ' Rejoined as high * &H100 + low, the word layout Write_Flash builds, so the two
                ' compare directly; on a failed transfer ReadBuff is left unchanged.
                ReadBuff(k) = ReadHBt * &H100 + ReadLBt ' as Low Byte + High byte
            Next
            Exit Sub
        End If


    End Sub

    Private Sub AVR_LoadWriteEEPROMCommand_HV(ByRef er As Int32)
        Dim Ins(0 To 0) As Byte
        Dim Iin(0 To 0) As Byte
        Dim RR(0 To 1) As Byte

        Ins(0) = &H11
        Iin(0) = &H4C

        AVR_WR_HV(1, Ins, Iin, RR, er)

    End Sub


    Private Sub AVR_LoadEEPROMPageBuffer_HV(ByVal PageLength As Int32, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)
        Dim k As Byte
        Dim i As Int32

        Dim Ins(0 To 4) As Byte
        Dim Iin(0 To 4) As Byte
        Dim PageIns(0 To 20) As Byte
        Dim PageIin(0 To 20) As Byte
        Dim data(0 To 20) As Byte


        Iin(0) = &HC
        Iin(1) = 28 '1C
        Iin(2) = 44 '2C
        Iin(3) = 109 '6D
        Iin(4) = 108 '6C

        ' Five frames per byte: low address, high address, data byte, and two frames with zero
        ' data from Ins(3) and Ins(4); a 4-byte page uses 20 frames, indexes 0 to 19 of the
        ' 21-slot arrays.
        For k = 0 To PageLength - 1
            PageIns(k * 5 + 0) = LowAdr + k
            PageIin(k * 5 + 0) = Iin(0)

            PageIns(k * 5 + 1) = HighAdr
            PageIin(k * 5 + 1) = Iin(1)

            PageIns(k * 5 + 2) = WriteBuff(k) And &HFF 'WriteLBt
            PageIin(k * 5 + 2) = Iin(2)

            PageIns(k * 5 + 3) = Ins(3)
            PageIin(k * 5 + 3) = Iin(3)

            PageIns(k * 5 + 4) = Ins(4)
            PageIin(k * 5 + 4) = Iin(4)
        Next
        i = PageLength * 5
        AVR_WR_HV(i, PageIns, PageIin, data, er)

    End Sub


    Private Sub AVR_ProgramEEPROMPage_HV(ByVal HighAdr As Byte, ByRef er As Int32)

        Dim Ins(0 To 1) As Byte
        Dim Iin(0 To 1) As Byte
        Dim RR(0 To 1) As Byte


        ' Two frames whose data bytes stay at Ins's default 0, then a wait for SDO to go high.
        Iin(0) = &H64
        Iin(1) = &H6C
        AVR_WR_HV(2, Ins, Iin, RR, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_SDO_Wait_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
    End Sub

    Private Sub AVR_WriteEEPROMPageBytes_HV(ByVal PageLength As Int32, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef WriteBuff() As Int32, ByRef er As Int32)

        Dim k As Byte
        Dim Ins(0 To 5) As Byte
        Dim Iin(0 To 5) As Byte
        Dim RR(0 To 5) As Byte

        ' Writes one byte per AVR_WR_HV call with six frames (low address, high address, data
        ' byte, three zero frames) and waits on SDO after each, rather than loading a whole page
        ' first.
        Iin(0) = &HC
        Iin(1) = &H1C ' M0-PA0 M4-PA4 for input phase

        Iin(2) = &H2C 'M0-PA2 M4-
        Iin(3) = &H6D 'M0-PA2 M4-PA5
        Iin(4) = &H64 'M0-PA4 M4-PA4 
        Iin(5) = &H6C 'M0-PA4 M4-PA4

        ' Low Write


        For k = 0 To PageLength - 1
            Ins(0) = LowAdr + k
            Ins(1) = HighAdr
            Ins(2) = WriteBuff(k) And &HFF
            AVR_WR_HV(6, Ins, Iin, RR, er)
            If er <> ERR_Valid Then
                Exit Sub
            End If

            AVR_SDO_Wait_HV(er)
        Next

    End Sub

    Private Sub AVR_LoadReadEEPROMCommand_HV(ByRef er As Int32)
        Dim Ins(0 To 0) As Byte
        Dim Iin(0 To 0) As Byte
        Dim RR(0 To 0) As Byte

        Ins(0) = &H3
        Iin(0) = &H4C

        AVR_WR_HV(1, Ins, Iin, RR, er)
        Return

    End Sub

    Private Sub AVR_ReadEEPROMByte_HV(ByVal PageLength As Int32, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef ReadBuff() As Int32, ByRef er As Int32)  'Single Byte Read at EEPROM Address
        Dim k As Byte
        Dim i As Int32
        Dim Ins(0 To 3) As Byte
        Dim Iin(0 To 3) As Byte
        Dim PageIns(0 To 20) As Byte
        Dim PageIin(0 To 20) As Byte
        Dim result_data(0 To 20) As Byte


        Iin(0) = &HC
        Iin(1) = &H1C ' M0-PA0 M4-PA4 for input phase
        Iin(2) = 104  '&H68 'Low byte read: PC=0, BS=0, Oe=0
        Iin(3) = &H6C 'Low byte write

        ' Four frames per byte; the value is the reply to the fourth frame, index k * 4 + 3, a
        ' single byte that matches the byte values Write_EEP compares against.
        For k = 0 To PageLength - 1
            PageIns(k * 4 + 0) = LowAdr + k
            PageIin(k * 4 + 0) = Iin(0)

            PageIns(k * 4 + 1) = HighAdr
            PageIin(k * 4 + 1) = Iin(1)

            PageIns(k * 4 + 2) = Ins(2)         ' Low Read
            PageIin(k * 4 + 2) = Iin(2)

            PageIns(k * 4 + 3) = Ins(3)
            PageIin(k * 4 + 3) = Iin(3)

        Next
        i = PageLength * 4
        AVR_WR_HV(i, PageIns, PageIin, result_data, er)
        ' Return Data
        If er = ERR_Valid Then
            For k = 0 To PageLength - 1
                ReadBuff(k) = result_data(k * 4 + 3)
            Next
        End If
    End Sub
    Private Sub AVR_LoadNoOperationCommand_HV(ByRef er As Int32)
        Dim Ins(0 To 0) As Byte
        Dim Iin(0 To 0) As Byte
        Dim RR(0 To 0) As Byte

        ' Sends a zero command byte and waits for SDO high; it runs after each HV page write and
        ' once more after the flash write loop.
        Ins(0) = &H0
        Iin(0) = &H4C

        AVR_WR_HV(1, Ins, Iin, RR, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_SDO_Wait_HV(er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        Return
    End Sub

    Private Sub AVR_Enter_HV(ByRef er As Int32)
        Dim i As Int32
        Dim d1(0 To 66) As Byte
        Dim d2(0 To 66) As Byte

        ' 2divisions
        ' Reset Low
        i = 1
        ' Each step writes one whole-port byte through AVR_Output_HV and sleeps at least the
        ' minimum its comment states, e.g. 100 ms where over 12 ms is needed.
        d1(0) = &B10110
        AVR_Output_HV(d1, d2, i, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Over 12ms Wait
        Threading.Thread.Sleep(100)
        ' Set High Reset
        i = 1
        d1(0) = &B10111
        AVR_Output_HV(d1, d2, i, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Over 3us Wait
        Threading.Thread.Sleep(1)
        ' Program Mode (RESET=H) の後は、1msec以内に12個のクロックを出す。
        i = 1
        d1(0) = &H95
        AVR_Output_HV(d1, d2, i, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Over 20clock Wait
        Threading.Thread.Sleep(1)
        ' 1MHzの場合、（（ちょっと安全を見て20cycle)

        ' Reset Low
        ' Set High Reset
        FT_Status = FT_SetBitMode(FT_Handle, &HDF, 4)
        ' The mask &HDF just set makes bit 5 (&H20, SDO) the only input, so AVR_WR_HV and
        ' AVR_SDO_Wait_HV can sample the chip's output; FT232R_Open had made all eight pins
        ' outputs in HV mode.
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If
        ' Over 6us
        Threading.Thread.Sleep(10)

        er = ERR_Valid

    End Sub

    Private Sub AVR_Exit_HV(ByRef er As Int32)

        Dim i As Int32
        Dim d1(0 To 66) As Byte
        Dim d2(0 To 66) As Byte

        ' 2divisions
        ' Reset Low
        i = 1
        ' Mirrors AVR_Enter_HV, writing the two reset-phase bytes in the opposite order with 10 ms
        ' waits.
        d1(0) = &B10111
        AVR_Output_HV(d1, d2, i, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Over 12ms Wait
        Threading.Thread.Sleep(10)
        ' Set High Reset
        i = 1
        d1(0) = &B10110
        AVR_Output_HV(d1, d2, i, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If
        ' Over 6us Wait
        Threading.Thread.Sleep(10)

        ' Reset Low
        ' Set High Reset

        ' Bitbang Signal to all pins output low */
        FT_Status = FT_SetBitMode(FT_Handle, &H0, 4)

        ' A zero mask makes every pin an input while staying in synchronous mode; FT232R_Close
        ' then leaves bit-bang mode altogether.
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If
        ' Over 6us
        Threading.Thread.Sleep(10)


        er = ERR_Valid

    End Sub

    Private Sub AVR_WR_HV(ByVal num As Int32, ByRef Din() As Byte, ByRef Iin() As Byte, ByRef Dout() As Byte, ByRef er As Int32)

        Dim SDO As Byte
        Dim i, j, Cnt As Int32
        Dim ins(0 To 9000) As Byte
        Dim data(0 To 9000) As Byte

        Cnt = 0
        ' All num frames are encoded into one buffer, sent in one transfer and decoded into one
        ' reply byte per frame.
        AVR_Instruction_HV(num, Din, Iin, ins, Cnt, er)
        If er <> ERR_Valid Then
            Exit Sub
        End If

        AVR_Output_HV(ins, data, Cnt, er)
        If er = ERR_Valid Then
            Cnt = 0
            ' Each frame is 22 samples: a start pair, eight bit pairs and two trailing pairs.
            ' Reading at Cnt + 2, + 4 ... + 16 takes bit 5 (&H20, SDO) from the low sample of each
            ' data-bit pair, and += 6 then moves to the next frame, so frame j spans samples 22 *
            ' j to 22 * j + 21.
            For j = 0 To num - 1
                Dout(j) = &H0
                For i = 7 To 0 Step -1
                    Cnt += &H2
                    If (data(Cnt) And &H20) <> 0 Then
                        SDO = 1
                    Else
                        SDO = 0
                    End If
                    Dout(j) = (Dout(j) << 1) + SDO
                Next
                Cnt += &H6
            Next
            er = ERR_Valid
        End If
    End Sub

    Private Sub AVR_Instruction_HV(ByVal num As Int32, ByRef Din() As Byte, ByRef Iin() As Byte, ByRef WriteBytes() As Byte, ByRef NumberOfBytes As Int32, ByRef er As Int32)

        Dim SDI As Int32
        Dim i As Int32
        Dim ins As Byte
        Dim SII_SCI As Byte

        ' XTAL1 - Hardware Higth
        ' WR    - Hardware Higth
        ' BS1   - Hardware Low
        ' PAGEL - Hardware Low
        SII_SCI = &HB1
        ' The idle pattern &HB1 keeps bit 4 (&H10) only on every third frame, starting at frame 0,
        ' and clears it on the others.
        For i = 0 To num - 1
            ' SII (PC3) was transmitted serially
            If (i Mod 3 = 0) Then
                ins = SII_SCI And &HFF
            Else
                ins = SII_SCI And Not &H10
            End If
            ' Start pair: the idle pattern with the clock bit (&H4, SCI) first low, then high, and
            ' no data bits set.
            WriteBytes(NumberOfBytes) = ins
            WriteBytes(NumberOfBytes + 1) = ins Or &H4      'SCI set
            NumberOfBytes = NumberOfBytes + 2
            ' Bits go out most significant bit first: Din on &H40 (SDI) and Iin on &H8 (SII) share
            ' each pair, and the clock is raised in the second sample.
            For SDI = 7 To 0 Step -1             ' Ins First STDI is Highbit
                If Din(i) And CByte(1 << SDI) Then
                    WriteBytes(NumberOfBytes) = ins Or &H40
                Else
                    WriteBytes(NumberOfBytes) = ins
                End If

                If Iin(i) And CByte(1 << SDI) Then
                    WriteBytes(NumberOfBytes) = WriteBytes(NumberOfBytes) Or &H8
                End If
                WriteBytes(NumberOfBytes + 1) = WriteBytes(NumberOfBytes) Or &H4        ' SCI=1 High
                NumberOfBytes = NumberOfBytes + 2
            Next

            ' Two trailing clock pairs with both data lines low complete the 22-sample frame; the
            ' read offsets in AVR_WR_HV depend on this length.
            WriteBytes(NumberOfBytes) = ins
            WriteBytes(NumberOfBytes + 1) = ins Or &H4
            NumberOfBytes = NumberOfBytes + 2

            WriteBytes(NumberOfBytes) = ins
            WriteBytes(NumberOfBytes + 1) = ins Or &H4
            NumberOfBytes = NumberOfBytes + 2
        Next
        er = ERR_Valid
    End Sub
    Private Sub AVR_SDO_Wait_HV(ByRef er As Int32)
        Dim i As Int32
        Dim Tx(0 To 0) As Byte
        Dim Rx(0 To 0) As Byte
        ' Sends the single byte &H91 up to 100 times with no delay and returns as soon as a sample
        ' shows bit 5 (&H20, SDO) high, so the total wait depends on the speed chosen in
        ' FT232R_Open.
        For i = 1 To 100
            Tx(0) = &H91
            AVR_Output_HV(Tx, Rx, 1, er)
            If (Rx(0) And &H20) <> 0 Then
                er = ERR_Valid
                Return
            End If
        Next
        er = ERR_Invalid
    End Sub
    ''' <summary>
    ''' Same transfer as AVR_Output_LV, except that a count of zero bytes written or read is also
    ''' treated as failure.
    ''' </summary>
    Private Sub AVR_Output_HV(ByRef WB() As Byte, ByRef RB() As Byte, NB As Int32, ByRef er As Int32)
        FT_Status = FT_Purge(FT_Handle, FT_PURGE_RX Or FT_PURGE_TX)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If

        Dim NumBytesActuallyWritten As Int32
        Dim NumBytesActuallyRead As Int32

        FT_Status = FT_Write(FT_Handle, WB, NB, NumBytesActuallyWritten)

        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If

        If NumBytesActuallyWritten = 0 Then
            er = ERR_Invalid
            Exit Sub

        End If
        FT_Status = FT_Read(FT_Handle, RB, NB, NumBytesActuallyRead)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Exit Sub
        End If

        If NumBytesActuallyRead = 0 Then
            er = ERR_Invalid
            Exit Sub
        End If

        er = ERR_Valid

    End Sub

End Class
