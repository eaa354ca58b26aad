<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Mode_HVSP = New System.Windows.Forms.RadioButton()
        Me.Mode_LVSP = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Speed_High = New System.Windows.Forms.RadioButton()
        Me.Speed_Middle = New System.Windows.Forms.RadioButton()
        Me.Speed_Standard = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBox_Flash = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Fuse_Rev4 = New System.Windows.Forms.RadioButton()
        Me.Fuse_Rev8 = New System.Windows.Forms.RadioButton()
        Me.Fuse_Rev7 = New System.Windows.Forms.RadioButton()
        Me.Fuse_Other = New System.Windows.Forms.RadioButton()
        Me.EFuse = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.HFuse = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.LFuse = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.SignatureRead = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.OtherDevice16kB = New System.Windows.Forms.RadioButton()
        Me.OtherDevice2kB = New System.Windows.Forms.RadioButton()
        Me.OtherDevice8kB = New System.Windows.Forms.RadioButton()
        Me.ATtiny85 = New System.Windows.Forms.RadioButton()
        Me.ATmega88 = New System.Windows.Forms.RadioButton()
        Me.ATmega168 = New System.Windows.Forms.RadioButton()
        Me.ATmega328P = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.FirmFolder_Button = New System.Windows.Forms.Button()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.FirmwareFolder = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.FuseRead = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.FT232RL_Serial = New System.Windows.Forms.ComboBox()
        Me.ProgressBar_Fuse = New System.Windows.Forms.ProgressBar()
        Me.CheckBox_Fuse = New System.Windows.Forms.CheckBox()
        Me.ProgressBar_EEPROM = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar_Flash = New System.Windows.Forms.ProgressBar()
        Me.EEPROMData = New System.Windows.Forms.TextBox()
        Me.FlashProgram = New System.Windows.Forms.TextBox()
        Me.CheckBox_EEPROM = New System.Windows.Forms.CheckBox()
        Me.Firm_write = New System.Windows.Forms.Button()
        Me.Close_Button = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.GroupBox2)
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.CheckBox_Flash)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label36)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Controls.Add(Me.SignatureRead)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.FirmFolder_Button)
        Me.GroupBox4.Controls.Add(Me.Label34)
        Me.GroupBox4.Controls.Add(Me.FirmwareFolder)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.FuseRead)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Controls.Add(Me.FT232RL_Serial)
        Me.GroupBox4.Controls.Add(Me.ProgressBar_Fuse)
        Me.GroupBox4.Controls.Add(Me.CheckBox_Fuse)
        Me.GroupBox4.Controls.Add(Me.ProgressBar_EEPROM)
        Me.GroupBox4.Controls.Add(Me.ProgressBar_Flash)
        Me.GroupBox4.Controls.Add(Me.EEPROMData)
        Me.GroupBox4.Controls.Add(Me.FlashProgram)
        Me.GroupBox4.Controls.Add(Me.CheckBox_EEPROM)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Mode_HVSP)
        Me.GroupBox2.Controls.Add(Me.Mode_LVSP)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Mode_HVSP
        '
        resources.ApplyResources(Me.Mode_HVSP, "Mode_HVSP")
        Me.Mode_HVSP.Name = "Mode_HVSP"
        Me.Mode_HVSP.UseVisualStyleBackColor = True
        '
        'Mode_LVSP
        '
        resources.ApplyResources(Me.Mode_LVSP, "Mode_LVSP")
        Me.Mode_LVSP.Checked = True
        Me.Mode_LVSP.Name = "Mode_LVSP"
        Me.Mode_LVSP.TabStop = True
        Me.Mode_LVSP.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Speed_High)
        Me.GroupBox1.Controls.Add(Me.Speed_Middle)
        Me.GroupBox1.Controls.Add(Me.Speed_Standard)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.DimGray
        Me.Label7.Name = "Label7"
        '
        'Speed_High
        '
        resources.ApplyResources(Me.Speed_High, "Speed_High")
        Me.Speed_High.Name = "Speed_High"
        Me.Speed_High.UseVisualStyleBackColor = True
        '
        'Speed_Middle
        '
        resources.ApplyResources(Me.Speed_Middle, "Speed_Middle")
        Me.Speed_Middle.Name = "Speed_Middle"
        Me.Speed_Middle.UseVisualStyleBackColor = True
        '
        'Speed_Standard
        '
        resources.ApplyResources(Me.Speed_Standard, "Speed_Standard")
        Me.Speed_Standard.Checked = True
        Me.Speed_Standard.Name = "Speed_Standard"
        Me.Speed_Standard.TabStop = True
        Me.Speed_Standard.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'CheckBox_Flash
        '
        resources.ApplyResources(Me.CheckBox_Flash, "CheckBox_Flash")
        Me.CheckBox_Flash.Checked = True
        Me.CheckBox_Flash.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Flash.Name = "CheckBox_Flash"
        Me.CheckBox_Flash.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.Color.DimGray
        Me.Label5.Name = "Label5"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.ForeColor = System.Drawing.Color.DimGray
        Me.Label36.Name = "Label36"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Fuse_Rev4)
        Me.GroupBox6.Controls.Add(Me.Fuse_Rev8)
        Me.GroupBox6.Controls.Add(Me.Fuse_Rev7)
        Me.GroupBox6.Controls.Add(Me.Fuse_Other)
        Me.GroupBox6.Controls.Add(Me.EFuse)
        Me.GroupBox6.Controls.Add(Me.Label26)
        Me.GroupBox6.Controls.Add(Me.Label63)
        Me.GroupBox6.Controls.Add(Me.HFuse)
        Me.GroupBox6.Controls.Add(Me.Label64)
        Me.GroupBox6.Controls.Add(Me.Label25)
        Me.GroupBox6.Controls.Add(Me.Label24)
        Me.GroupBox6.Controls.Add(Me.LFuse)
        Me.GroupBox6.Controls.Add(Me.Label23)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'Fuse_Rev4
        '
        resources.ApplyResources(Me.Fuse_Rev4, "Fuse_Rev4")
        Me.Fuse_Rev4.Name = "Fuse_Rev4"
        Me.Fuse_Rev4.UseVisualStyleBackColor = True
        '
        'Fuse_Rev8
        '
        resources.ApplyResources(Me.Fuse_Rev8, "Fuse_Rev8")
        Me.Fuse_Rev8.Name = "Fuse_Rev8"
        Me.Fuse_Rev8.UseVisualStyleBackColor = True
        '
        'Fuse_Rev7
        '
        resources.ApplyResources(Me.Fuse_Rev7, "Fuse_Rev7")
        Me.Fuse_Rev7.Name = "Fuse_Rev7"
        Me.Fuse_Rev7.UseVisualStyleBackColor = True
        '
        'Fuse_Other
        '
        resources.ApplyResources(Me.Fuse_Other, "Fuse_Other")
        Me.Fuse_Other.Checked = True
        Me.Fuse_Other.Name = "Fuse_Other"
        Me.Fuse_Other.TabStop = True
        Me.Fuse_Other.UseVisualStyleBackColor = True
        '
        'EFuse
        '
        resources.ApplyResources(Me.EFuse, "EFuse")
        Me.EFuse.Name = "EFuse"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label63
        '
        resources.ApplyResources(Me.Label63, "Label63")
        Me.Label63.Name = "Label63"
        '
        'HFuse
        '
        resources.ApplyResources(Me.HFuse, "HFuse")
        Me.HFuse.Name = "HFuse"
        '
        'Label64
        '
        resources.ApplyResources(Me.Label64, "Label64")
        Me.Label64.Name = "Label64"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'LFuse
        '
        resources.ApplyResources(Me.LFuse, "LFuse")
        Me.LFuse.Name = "LFuse"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'SignatureRead
        '
        Me.SignatureRead.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.SignatureRead, "SignatureRead")
        Me.SignatureRead.Name = "SignatureRead"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.OtherDevice16kB)
        Me.GroupBox5.Controls.Add(Me.OtherDevice2kB)
        Me.GroupBox5.Controls.Add(Me.OtherDevice8kB)
        Me.GroupBox5.Controls.Add(Me.ATtiny85)
        Me.GroupBox5.Controls.Add(Me.ATmega88)
        Me.GroupBox5.Controls.Add(Me.ATmega168)
        Me.GroupBox5.Controls.Add(Me.ATmega328P)
        Me.GroupBox5.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'OtherDevice16kB
        '
        resources.ApplyResources(Me.OtherDevice16kB, "OtherDevice16kB")
        Me.OtherDevice16kB.Name = "OtherDevice16kB"
        Me.OtherDevice16kB.UseVisualStyleBackColor = True
        '
        'OtherDevice2kB
        '
        resources.ApplyResources(Me.OtherDevice2kB, "OtherDevice2kB")
        Me.OtherDevice2kB.Name = "OtherDevice2kB"
        Me.OtherDevice2kB.UseVisualStyleBackColor = True
        '
        'OtherDevice8kB
        '
        resources.ApplyResources(Me.OtherDevice8kB, "OtherDevice8kB")
        Me.OtherDevice8kB.Name = "OtherDevice8kB"
        Me.OtherDevice8kB.UseVisualStyleBackColor = True
        '
        'ATtiny85
        '
        resources.ApplyResources(Me.ATtiny85, "ATtiny85")
        Me.ATtiny85.Name = "ATtiny85"
        Me.ATtiny85.UseVisualStyleBackColor = True
        '
        'ATmega88
        '
        resources.ApplyResources(Me.ATmega88, "ATmega88")
        Me.ATmega88.Name = "ATmega88"
        Me.ATmega88.UseVisualStyleBackColor = True
        '
        'ATmega168
        '
        resources.ApplyResources(Me.ATmega168, "ATmega168")
        Me.ATmega168.Checked = True
        Me.ATmega168.Name = "ATmega168"
        Me.ATmega168.TabStop = True
        Me.ATmega168.UseVisualStyleBackColor = True
        '
        'ATmega328P
        '
        resources.ApplyResources(Me.ATmega328P, "ATmega328P")
        Me.ATmega328P.Name = "ATmega328P"
        Me.ATmega328P.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'FirmFolder_Button
        '
        resources.ApplyResources(Me.FirmFolder_Button, "FirmFolder_Button")
        Me.FirmFolder_Button.Name = "FirmFolder_Button"
        Me.FirmFolder_Button.UseVisualStyleBackColor = True
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.ForeColor = System.Drawing.Color.DimGray
        Me.Label34.Name = "Label34"
        '
        'FirmwareFolder
        '
        resources.ApplyResources(Me.FirmwareFolder, "FirmwareFolder")
        Me.FirmwareFolder.Name = "FirmwareFolder"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'FuseRead
        '
        Me.FuseRead.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.FuseRead, "FuseRead")
        Me.FuseRead.Name = "FuseRead"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'FT232RL_Serial
        '
        Me.FT232RL_Serial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.FT232RL_Serial, "FT232RL_Serial")
        Me.FT232RL_Serial.FormattingEnabled = True
        Me.FT232RL_Serial.Name = "FT232RL_Serial"
        '
        'ProgressBar_Fuse
        '
        Me.ProgressBar_Fuse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        resources.ApplyResources(Me.ProgressBar_Fuse, "ProgressBar_Fuse")
        Me.ProgressBar_Fuse.Name = "ProgressBar_Fuse"
        Me.ProgressBar_Fuse.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'CheckBox_Fuse
        '
        resources.ApplyResources(Me.CheckBox_Fuse, "CheckBox_Fuse")
        Me.CheckBox_Fuse.Name = "CheckBox_Fuse"
        Me.CheckBox_Fuse.UseVisualStyleBackColor = True
        '
        'ProgressBar_EEPROM
        '
        Me.ProgressBar_EEPROM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        resources.ApplyResources(Me.ProgressBar_EEPROM, "ProgressBar_EEPROM")
        Me.ProgressBar_EEPROM.Name = "ProgressBar_EEPROM"
        Me.ProgressBar_EEPROM.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'ProgressBar_Flash
        '
        Me.ProgressBar_Flash.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        resources.ApplyResources(Me.ProgressBar_Flash, "ProgressBar_Flash")
        Me.ProgressBar_Flash.Name = "ProgressBar_Flash"
        Me.ProgressBar_Flash.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'EEPROMData
        '
        resources.ApplyResources(Me.EEPROMData, "EEPROMData")
        Me.EEPROMData.Name = "EEPROMData"
        '
        'FlashProgram
        '
        resources.ApplyResources(Me.FlashProgram, "FlashProgram")
        Me.FlashProgram.Name = "FlashProgram"
        '
        'CheckBox_EEPROM
        '
        resources.ApplyResources(Me.CheckBox_EEPROM, "CheckBox_EEPROM")
        Me.CheckBox_EEPROM.Checked = True
        Me.CheckBox_EEPROM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_EEPROM.Name = "CheckBox_EEPROM"
        Me.CheckBox_EEPROM.UseVisualStyleBackColor = True
        '
        'Firm_write
        '
        resources.ApplyResources(Me.Firm_write, "Firm_write")
        Me.Firm_write.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Firm_write.Name = "Firm_write"
        Me.Firm_write.UseVisualStyleBackColor = True
        '
        'Close_Button
        '
        resources.ApplyResources(Me.Close_Button, "Close_Button")
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Name = "Label9"
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Close_Button)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Firm_write)
        Me.Name = "Form1"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Fuse_Rev7 As System.Windows.Forms.RadioButton
    Friend WithEvents Fuse_Other As System.Windows.Forms.RadioButton
    Friend WithEvents EFuse As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents HFuse As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents LFuse As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents ATmega88 As System.Windows.Forms.RadioButton
    Friend WithEvents ATmega168 As System.Windows.Forms.RadioButton
    Friend WithEvents ATmega328P As System.Windows.Forms.RadioButton
    Friend WithEvents Firm_write As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents FirmFolder_Button As System.Windows.Forms.Button
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents FirmwareFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents FuseRead As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents FT232RL_Serial As System.Windows.Forms.ComboBox
    Friend WithEvents ProgressBar_Fuse As System.Windows.Forms.ProgressBar
    Friend WithEvents CheckBox_Fuse As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar_EEPROM As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar_Flash As System.Windows.Forms.ProgressBar
    Friend WithEvents EEPROMData As System.Windows.Forms.TextBox
    Friend WithEvents FlashProgram As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_EEPROM As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Flash As System.Windows.Forms.CheckBox
    Friend WithEvents Close_Button As System.Windows.Forms.Button
    Friend WithEvents Fuse_Rev4 As System.Windows.Forms.RadioButton
    Friend WithEvents Fuse_Rev8 As System.Windows.Forms.RadioButton
    Friend WithEvents ATtiny85 As System.Windows.Forms.RadioButton
    Friend WithEvents SignatureRead As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OtherDevice8kB As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OtherDevice16kB As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Speed_Standard As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Speed_High As System.Windows.Forms.RadioButton
    Friend WithEvents Speed_Middle As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Mode_HVSP As System.Windows.Forms.RadioButton
    Friend WithEvents Mode_LVSP As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OtherDevice2kB As System.Windows.Forms.RadioButton

End Class
