Imports DevComponents.DotNetBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits DevComponents.DotNetBar.OfficeForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.SideNav1 = New DevComponents.DotNetBar.Controls.SideNav()
        Me.SideNavPanel1 = New DevComponents.DotNetBar.Controls.SideNavPanel()
        Me.SideNavItem1 = New DevComponents.DotNetBar.Controls.SideNavItem()
        Me.Separator1 = New DevComponents.DotNetBar.Separator()
        Me.TabHome = New DevComponents.DotNetBar.Controls.SideNavItem()
        Me.styleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.SideNavPanel2 = New DevComponents.DotNetBar.Controls.SideNavPanel()
        Me.SideNavItem3 = New DevComponents.DotNetBar.Controls.SideNavItem()
        Me.SideNavPanel3 = New DevComponents.DotNetBar.Controls.SideNavPanel()
        Me.LabelX12 = New DevComponents.DotNetBar.LabelX()
        Me.ColorAway = New DevComponents.DotNetBar.ColorPickerButton()
        Me.BtnTestAway = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX11 = New DevComponents.DotNetBar.LabelX()
        Me.ColorRinger = New DevComponents.DotNetBar.ColorPickerButton()
        Me.BtnTestRinger = New DevComponents.DotNetBar.ButtonX()
        Me.PicPlugininstalleret = New System.Windows.Forms.PictureBox()
        Me.LabelX13 = New DevComponents.DotNetBar.LabelX()
        Me.PicLampeinstalleret = New System.Windows.Forms.PictureBox()
        Me.Pic3CXInstalleret = New System.Windows.Forms.PictureBox()
        Me.LabelX44 = New DevComponents.DotNetBar.LabelX()
        Me.ColorLunch = New DevComponents.DotNetBar.ColorPickerButton()
        Me.BtnTestLunch = New DevComponents.DotNetBar.ButtonX()
        Me.ColorLedig = New DevComponents.DotNetBar.ColorPickerButton()
        Me.ColorAway2 = New DevComponents.DotNetBar.ColorPickerButton()
        Me.BtnTestAway2 = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX14 = New DevComponents.DotNetBar.LabelX()
        Me.ColorOptaget = New DevComponents.DotNetBar.ColorPickerButton()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.SideNavItem4 = New DevComponents.DotNetBar.Controls.SideNavItem()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.btnTestLedig = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.BtnTestOptaget = New DevComponents.DotNetBar.ButtonX()
        Me.Btn_AddPlugin = New DevComponents.DotNetBar.ButtonX()
        Me.Btn_RemovePlugin = New DevComponents.DotNetBar.ButtonX()
        Me.lbl3cxphoneinstalled = New DevComponents.DotNetBar.LabelX()
        Me.PicLicensinstalleret = New System.Windows.Forms.PictureBox()
        Me.Line6 = New DevComponents.DotNetBar.Controls.Line()
        Me.LabelX50 = New DevComponents.DotNetBar.LabelX()
        Me.LicenseCheck = New System.Windows.Forms.PictureBox()
        Me.LabelX31 = New DevComponents.DotNetBar.LabelX()
        Me.TxtLicensekey = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtLicensinuse = New DevComponents.DotNetBar.LabelX()
        Me.LabelX47 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.txtAntalLicenser = New DevComponents.DotNetBar.LabelX()
        Me.txtver = New DevComponents.DotNetBar.LabelX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.txtLicensnøgle = New DevComponents.DotNetBar.LabelX()
        Me.LabelX16 = New DevComponents.DotNetBar.LabelX()
        Me.txtbruger = New DevComponents.DotNetBar.LabelX()
        Me.txtLicenseType = New DevComponents.DotNetBar.LabelX()
        Me.LabelX17 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX45 = New DevComponents.DotNetBar.LabelX()
        Me.txtstatus = New DevComponents.DotNetBar.LabelX()
        Me.btnActivate = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.Line1 = New DevComponents.DotNetBar.Controls.Line()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelX9 = New DevComponents.DotNetBar.LabelX()
        Me.Line2 = New DevComponents.DotNetBar.Controls.Line()
        Me.LabelX10 = New DevComponents.DotNetBar.LabelX()
        Me.Btn_sluk = New DevComponents.DotNetBar.ButtonX()
        Me.LblUdløbet = New DevComponents.DotNetBar.LabelX()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.SpeedRinger = New DevComponents.DotNetBar.Controls.Slider()
        Me.BtnRemove = New DevComponents.DotNetBar.ButtonX()
        Me.LicCheck = New System.ComponentModel.BackgroundWorker()
        Me.SideNavPanel4 = New DevComponents.DotNetBar.Controls.SideNavPanel()
        Me.ComboLanguage = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.da = New DevComponents.Editors.ComboItem()
        Me.en = New DevComponents.Editors.ComboItem()
        Me.de = New DevComponents.Editors.ComboItem()
        Me.TabLanguage = New DevComponents.DotNetBar.Controls.SideNavItem()
        Me.SideNav1.SuspendLayout()
        Me.SideNavPanel1.SuspendLayout()
        Me.SideNavPanel2.SuspendLayout()
        Me.SideNavPanel3.SuspendLayout()
        CType(Me.PicPlugininstalleret, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLampeinstalleret, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic3CXInstalleret, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLicensinstalleret, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenseCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SideNavPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SideNav1
        '
        Me.SideNav1.AutoHide = False
        Me.SideNav1.Controls.Add(Me.SideNavPanel1)
        Me.SideNav1.Controls.Add(Me.SideNavPanel2)
        Me.SideNav1.Controls.Add(Me.SideNavPanel3)
        Me.SideNav1.Controls.Add(Me.SideNavPanel4)
        resources.ApplyResources(Me.SideNav1, "SideNav1")
        Me.SideNav1.DockSide = DevComponents.DotNetBar.eDockSide.Left
        Me.SideNav1.Dock = System.Windows.Forms.DockStyle.Left
        Me.SideNav1.Expanded = False
        Me.SideNav1.ItemPaintStyle = DevComponents.DotNetBar.ePaintStyle.Office2007
        Me.SideNav1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SideNavItem1, Me.Separator1, Me.TabHome, Me.SideNavItem3, Me.SideNavItem4, Me.TabLanguage})
        Me.SideNav1.Name = "SideNav1"
        Me.SideNav1.SelectedPanel = Me.SideNavPanel1
        Me.SideNav1.SelectedRadioBorderColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(103, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.SideNav1.SideNavPanels.AddRange(New DevComponents.DotNetBar.Controls.SideNavPanel() {Me.SideNavPanel1, Me.SideNavPanel2, Me.SideNavPanel3, Me.SideNavPanel4})
        '
        'SideNavPanel1
        '
        Me.SideNavPanel1.Caption = "SideNavPanel1"
        Me.SideNavPanel1.Controls.Add(Me.lbl3cxphoneinstalled)
        Me.SideNavPanel1.Controls.Add(Me.LabelX3)
        Me.SideNavPanel1.Controls.Add(Me.PicLicensinstalleret)
        Me.SideNavPanel1.Controls.Add(Me.LabelX9)
        Me.SideNavPanel1.Controls.Add(Me.PictureBox1)
        Me.SideNavPanel1.Controls.Add(Me.Line2)
        Me.SideNavPanel1.Controls.Add(Me.LabelX10)
        Me.SideNavPanel1.Controls.Add(Me.Btn_sluk)
        Me.SideNavPanel1.Controls.Add(Me.Btn_AddPlugin)
        Me.SideNavPanel1.Controls.Add(Me.Btn_RemovePlugin)
        Me.SideNavPanel1.Controls.Add(Me.BtnRemove)
        resources.ApplyResources(Me.SideNavPanel1, "SideNavPanel1")
        Me.SideNavPanel1.Location = New System.Drawing.Point(205, 1)
        Me.SideNavPanel1.Name = "SideNavPanel1"
        Me.SideNavPanel1.SideNav = Me.SideNav1
        '
        'SideNavItem1
        '
        resources.ApplyResources(Me.SideNavItem1, "SideNavItem1")
        Me.SideNavItem1.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.SideNavItem1.Name = "SideNavItem1"
        '
        'Separator1
        '
        resources.ApplyResources(Me.Separator1, "Separator1")
        Me.Separator1.Name = "Separator1"
        '
        'TabHome
        '
        resources.ApplyResources(Me.TabHome, "TabHome")
        Me.TabHome.IsSystemMenu = True
        Me.TabHome.Name = "TabHome"
        Me.TabHome.Panel = Me.SideNavPanel1
        Me.TabHome.Symbol = ""
        '
        'styleManager1
        '
        Me.styleManager1.ManagerColorTint = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(217, Byte), Integer))
        '
        'SideNavPanel2
        '
        Me.SideNavPanel2.Caption = "SideNavPanel2"
        Me.SideNavPanel2.Controls.Add(Me.LabelX12)
        Me.SideNavPanel2.Controls.Add(Me.ColorAway)
        Me.SideNavPanel2.Controls.Add(Me.BtnTestAway)
        Me.SideNavPanel2.Controls.Add(Me.LabelX11)
        Me.SideNavPanel2.Controls.Add(Me.ColorRinger)
        Me.SideNavPanel2.Controls.Add(Me.BtnTestRinger)
        Me.SideNavPanel2.Controls.Add(Me.PicPlugininstalleret)
        Me.SideNavPanel2.Controls.Add(Me.LabelX13)
        Me.SideNavPanel2.Controls.Add(Me.PicLampeinstalleret)
        Me.SideNavPanel2.Controls.Add(Me.Pic3CXInstalleret)
        Me.SideNavPanel2.Controls.Add(Me.LabelX44)
        Me.SideNavPanel2.Controls.Add(Me.ColorLunch)
        Me.SideNavPanel2.Controls.Add(Me.BtnTestLunch)
        Me.SideNavPanel2.Controls.Add(Me.ColorLedig)
        Me.SideNavPanel2.Controls.Add(Me.ColorAway2)
        Me.SideNavPanel2.Controls.Add(Me.BtnTestAway2)
        Me.SideNavPanel2.Controls.Add(Me.LabelX14)
        Me.SideNavPanel2.Controls.Add(Me.ColorOptaget)
        Me.SideNavPanel2.Controls.Add(Me.LabelX1)
        Me.SideNavPanel2.Controls.Add(Me.LabelX4)
        Me.SideNavPanel2.Controls.Add(Me.btnTestLedig)
        Me.SideNavPanel2.Controls.Add(Me.LabelX2)
        Me.SideNavPanel2.Controls.Add(Me.BtnTestOptaget)
        Me.SideNavPanel2.Controls.Add(Me.SpeedRinger)
        resources.ApplyResources(Me.SideNavPanel2, "SideNavPanel2")
        Me.SideNavPanel2.Location = New System.Drawing.Point(205, 1)
        Me.SideNavPanel2.Name = "SideNavPanel2"
        Me.SideNavPanel2.SideNav = Me.SideNav1
        '
        'SideNavItem3
        '
        resources.ApplyResources(Me.SideNavItem3, "SideNavItem3")
        Me.SideNavItem3.Name = "SideNavItem3"
        Me.SideNavItem3.Panel = Me.SideNavPanel2
        '
        'SideNavPanel3
        '
        Me.SideNavPanel3.Caption = "SideNavPanel3"
        Me.SideNavPanel3.Controls.Add(Me.LabelX50)
        Me.SideNavPanel3.Controls.Add(Me.Line6)
        Me.SideNavPanel3.Controls.Add(Me.LicenseCheck)
        Me.SideNavPanel3.Controls.Add(Me.LabelX31)
        Me.SideNavPanel3.Controls.Add(Me.TxtLicensekey)
        Me.SideNavPanel3.Controls.Add(Me.TableLayoutPanel1)
        Me.SideNavPanel3.Controls.Add(Me.btnActivate)
        Me.SideNavPanel3.Controls.Add(Me.LabelX5)
        Me.SideNavPanel3.Controls.Add(Me.Line1)
        Me.SideNavPanel3.Controls.Add(Me.LblUdløbet)
        resources.ApplyResources(Me.SideNavPanel3, "SideNavPanel3")
        Me.SideNavPanel3.Location = New System.Drawing.Point(205, 1)
        Me.SideNavPanel3.Name = "SideNavPanel3"
        Me.SideNavPanel3.SideNav = Me.SideNav1
        '
        'LabelX12
        '
        '
        '
        '
        Me.LabelX12.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX12, "LabelX12")
        Me.LabelX12.Name = "LabelX12"
        '
        'ColorAway
        '
        resources.ApplyResources(Me.ColorAway, "ColorAway")
        Me.ColorAway.Name = "ColorAway"
        Me.ColorAway.TextColor = System.Drawing.Color.Black
        '
        'BtnTestAway
        '
        resources.ApplyResources(Me.BtnTestAway, "BtnTestAway")
        Me.BtnTestAway.Name = "BtnTestAway"
        '
        'LabelX11
        '
        '
        '
        '
        Me.LabelX11.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX11, "LabelX11")
        Me.LabelX11.Name = "LabelX11"
        '
        'ColorRinger
        '
        Me.ColorRinger.AutoClosePopup = False
        Me.ColorRinger.BackColor = System.Drawing.SystemColors.InactiveCaption
        resources.ApplyResources(Me.ColorRinger, "ColorRinger")
        Me.ColorRinger.Name = "ColorRinger"
        Me.ColorRinger.PopupArrowColor = System.Drawing.Color.Black
        Me.ColorRinger.ShowColorsNoFill = False
        Me.ColorRinger.TextColor = System.Drawing.Color.Black
        Me.ColorRinger.UseColorTable = True
        '
        'BtnTestRinger
        '
        Me.BtnTestRinger.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.BtnTestRinger, "BtnTestRinger")
        Me.BtnTestRinger.Name = "BtnTestRinger"
        '
        'PicPlugininstalleret
        '
        Me.PicPlugininstalleret.BackgroundImage = Global._3CX_InsideLampConfig.My.Resources.Resources.cross_download
        Me.PicPlugininstalleret.ErrorImage = Global._3CX_InsideLampConfig.My.Resources.Resources.cross
        resources.ApplyResources(Me.PicPlugininstalleret, "PicPlugininstalleret")
        Me.PicPlugininstalleret.Name = "PicPlugininstalleret"
        Me.PicPlugininstalleret.TabStop = False
        '
        'LabelX13
        '
        '
        '
        '
        Me.LabelX13.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX13, "LabelX13")
        Me.LabelX13.Name = "LabelX13"
        '
        'PicLampeinstalleret
        '
        Me.PicLampeinstalleret.BackgroundImage = Global._3CX_InsideLampConfig.My.Resources.Resources.lightbulb_off
        Me.PicLampeinstalleret.ErrorImage = Global._3CX_InsideLampConfig.My.Resources.Resources.cross
        resources.ApplyResources(Me.PicLampeinstalleret, "PicLampeinstalleret")
        Me.PicLampeinstalleret.Name = "PicLampeinstalleret"
        Me.PicLampeinstalleret.TabStop = False
        '
        'Pic3CXInstalleret
        '
        Me.Pic3CXInstalleret.BackgroundImage = Global._3CX_InsideLampConfig.My.Resources.Resources.pbx_3cx_icon_FARVE2
        Me.Pic3CXInstalleret.ErrorImage = Global._3CX_InsideLampConfig.My.Resources.Resources.cancel
        resources.ApplyResources(Me.Pic3CXInstalleret, "Pic3CXInstalleret")
        Me.Pic3CXInstalleret.Name = "Pic3CXInstalleret"
        Me.Pic3CXInstalleret.TabStop = False
        '
        'LabelX44
        '
        '
        '
        '
        Me.LabelX44.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX44, "LabelX44")
        Me.LabelX44.Name = "LabelX44"
        '
        'ColorLunch
        '
        resources.ApplyResources(Me.ColorLunch, "ColorLunch")
        Me.ColorLunch.Name = "ColorLunch"
        Me.ColorLunch.TextColor = System.Drawing.Color.Black
        '
        'BtnTestLunch
        '
        resources.ApplyResources(Me.BtnTestLunch, "BtnTestLunch")
        Me.BtnTestLunch.Name = "BtnTestLunch"
        '
        'ColorLedig
        '
        resources.ApplyResources(Me.ColorLedig, "ColorLedig")
        Me.ColorLedig.Name = "ColorLedig"
        Me.ColorLedig.TextColor = System.Drawing.Color.Black
        '
        'ColorAway2
        '
        resources.ApplyResources(Me.ColorAway2, "ColorAway2")
        Me.ColorAway2.Name = "ColorAway2"
        Me.ColorAway2.TextColor = System.Drawing.Color.Black
        '
        'BtnTestAway2
        '
        resources.ApplyResources(Me.BtnTestAway2, "BtnTestAway2")
        Me.BtnTestAway2.Name = "BtnTestAway2"
        '
        'LabelX14
        '
        '
        '
        '
        Me.LabelX14.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX14, "LabelX14")
        Me.LabelX14.Name = "LabelX14"
        '
        'ColorOptaget
        '
        resources.ApplyResources(Me.ColorOptaget, "ColorOptaget")
        Me.ColorOptaget.Name = "ColorOptaget"
        Me.ColorOptaget.TextColor = System.Drawing.Color.Black
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX1, "LabelX1")
        Me.LabelX1.Name = "LabelX1"
        '
        'LabelX4
        '
        '
        '
        '
        Me.LabelX4.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX4, "LabelX4")
        Me.LabelX4.Name = "LabelX4"
        '
        'SideNavItem4
        '
        resources.ApplyResources(Me.SideNavItem4, "SideNavItem4")
        Me.SideNavItem4.Name = "SideNavItem4"
        Me.SideNavItem4.Panel = Me.SideNavPanel3
        '
        'LabelX3
        '
        '
        '
        '
        Me.LabelX3.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX3, "LabelX3")
        Me.LabelX3.Name = "LabelX3"
        '
        'btnTestLedig
        '
        Me.btnTestLedig.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.btnTestLedig, "btnTestLedig")
        Me.btnTestLedig.Name = "btnTestLedig"
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX2, "LabelX2")
        Me.LabelX2.Name = "LabelX2"
        '
        'BtnTestOptaget
        '
        Me.BtnTestOptaget.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.BtnTestOptaget, "BtnTestOptaget")
        Me.BtnTestOptaget.Name = "BtnTestOptaget"
        '
        'Btn_AddPlugin
        '
        Me.Btn_AddPlugin.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.Btn_AddPlugin, "Btn_AddPlugin")
        Me.Btn_AddPlugin.Name = "Btn_AddPlugin"
        '
        'Btn_RemovePlugin
        '
        Me.Btn_RemovePlugin.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.Btn_RemovePlugin, "Btn_RemovePlugin")
        Me.Btn_RemovePlugin.Name = "Btn_RemovePlugin"
        '
        'lbl3cxphoneinstalled
        '
        '
        '
        '
        Me.lbl3cxphoneinstalled.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.lbl3cxphoneinstalled, "lbl3cxphoneinstalled")
        Me.lbl3cxphoneinstalled.Name = "lbl3cxphoneinstalled"
        '
        'PicLicensinstalleret
        '
        Me.PicLicensinstalleret.BackgroundImage = Global._3CX_InsideLampConfig.My.Resources.Resources.accept
        Me.PicLicensinstalleret.ErrorImage = Global._3CX_InsideLampConfig.My.Resources.Resources.cross
        resources.ApplyResources(Me.PicLicensinstalleret, "PicLicensinstalleret")
        Me.PicLicensinstalleret.Name = "PicLicensinstalleret"
        Me.PicLicensinstalleret.TabStop = False
        '
        'Line6
        '
        Me.Line6.ForeColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Line6, "Line6")
        Me.Line6.Name = "Line6"
        '
        'LabelX50
        '
        '
        '
        '
        Me.LabelX50.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX50, "LabelX50")
        Me.LabelX50.Name = "LabelX50"
        '
        'LicenseCheck
        '
        Me.LicenseCheck.ErrorImage = Global._3CX_InsideLampConfig.My.Resources.Resources.cross
        resources.ApplyResources(Me.LicenseCheck, "LicenseCheck")
        Me.LicenseCheck.Name = "LicenseCheck"
        Me.LicenseCheck.TabStop = False
        '
        'LabelX31
        '
        '
        '
        '
        Me.LabelX31.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX31, "LabelX31")
        Me.LabelX31.Name = "LabelX31"
        '
        'TxtLicensekey
        '
        resources.ApplyResources(Me.TxtLicensekey, "TxtLicensekey")
        Me.TxtLicensekey.BackColor = System.Drawing.Color.GhostWhite
        Me.TxtLicensekey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtLicensekey.Name = "TxtLicensekey"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.txtLicensinuse, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX47, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX7, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtAntalLicenser, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtver, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX8, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.txtLicensnøgle, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX16, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtbruger, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtLicenseType, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX17, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX45, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtstatus, 1, 3)
        Me.TableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 47.95918!))
        '
        'txtLicensinuse
        '
        resources.ApplyResources(Me.txtLicensinuse, "txtLicensinuse")
        '
        '
        '
        Me.txtLicensinuse.BackgroundStyle.Class = ""
        Me.txtLicensinuse.Name = "txtLicensinuse"
        '
        'LabelX47
        '
        resources.ApplyResources(Me.LabelX47, "LabelX47")
        '
        '
        '
        Me.LabelX47.BackgroundStyle.Class = ""
        Me.LabelX47.Name = "LabelX47"
        '
        'LabelX7
        '
        resources.ApplyResources(Me.LabelX7, "LabelX7")
        '
        '
        '
        Me.LabelX7.BackgroundStyle.Class = ""
        Me.LabelX7.Name = "LabelX7"
        '
        'txtAntalLicenser
        '
        resources.ApplyResources(Me.txtAntalLicenser, "txtAntalLicenser")
        '
        '
        '
        Me.txtAntalLicenser.BackgroundStyle.Class = ""
        Me.txtAntalLicenser.Name = "txtAntalLicenser"
        '
        'txtver
        '
        resources.ApplyResources(Me.txtver, "txtver")
        '
        '
        '
        Me.txtver.BackgroundStyle.Class = ""
        Me.txtver.Name = "txtver"
        '
        'LabelX8
        '
        resources.ApplyResources(Me.LabelX8, "LabelX8")
        '
        '
        '
        Me.LabelX8.BackgroundStyle.Class = ""
        Me.LabelX8.Name = "LabelX8"
        '
        'txtLicensnøgle
        '
        resources.ApplyResources(Me.txtLicensnøgle, "txtLicensnøgle")
        '
        '
        '
        Me.txtLicensnøgle.BackgroundStyle.Class = ""
        Me.txtLicensnøgle.Name = "txtLicensnøgle"
        '
        'LabelX16
        '
        resources.ApplyResources(Me.LabelX16, "LabelX16")
        '
        '
        '
        Me.LabelX16.BackgroundStyle.Class = ""
        Me.LabelX16.Name = "LabelX16"
        '
        'txtbruger
        '
        resources.ApplyResources(Me.txtbruger, "txtbruger")
        '
        '
        '
        Me.txtbruger.BackgroundStyle.Class = ""
        Me.txtbruger.Name = "txtbruger"
        '
        'txtLicenseType
        '
        resources.ApplyResources(Me.txtLicenseType, "txtLicenseType")
        '
        '
        '
        Me.txtLicenseType.BackgroundStyle.Class = ""
        Me.txtLicenseType.Name = "txtLicenseType"
        '
        'LabelX17
        '
        resources.ApplyResources(Me.LabelX17, "LabelX17")
        '
        '
        '
        Me.LabelX17.BackgroundStyle.Class = ""
        Me.LabelX17.Name = "LabelX17"
        '
        'LabelX45
        '
        resources.ApplyResources(Me.LabelX45, "LabelX45")
        '
        '
        '
        Me.LabelX45.BackgroundStyle.Class = ""
        Me.LabelX45.Name = "LabelX45"
        '
        'txtstatus
        '
        resources.ApplyResources(Me.txtstatus, "txtstatus")
        '
        '
        '
        Me.txtstatus.BackgroundStyle.Class = ""
        Me.txtstatus.Name = "txtstatus"
        '
        'btnActivate
        '
        Me.btnActivate.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.btnActivate, "btnActivate")
        Me.btnActivate.Name = "btnActivate"
        '
        'LabelX5
        '
        '
        '
        '
        Me.LabelX5.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX5, "LabelX5")
        Me.LabelX5.Name = "LabelX5"
        '
        'Line1
        '
        Me.Line1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Line1, "Line1")
        Me.Line1.Name = "Line1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BackgroundImage = Global._3CX_InsideLampConfig.My.Resources.Resources.pbx_Light_logo2
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'LabelX9
        '
        '
        '
        '
        Me.LabelX9.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX9, "LabelX9")
        Me.LabelX9.Name = "LabelX9"
        '
        'Line2
        '
        Me.Line2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Line2, "Line2")
        Me.Line2.Name = "Line2"
        '
        'LabelX10
        '
        '
        '
        '
        Me.LabelX10.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LabelX10, "LabelX10")
        Me.LabelX10.Name = "LabelX10"
        '
        'Btn_sluk
        '
        Me.Btn_sluk.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        resources.ApplyResources(Me.Btn_sluk, "Btn_sluk")
        Me.Btn_sluk.Name = "Btn_sluk"
        '
        'LblUdløbet
        '
        '
        '
        '
        Me.LblUdløbet.BackgroundStyle.Class = ""
        resources.ApplyResources(Me.LblUdløbet, "LblUdløbet")
        Me.LblUdløbet.Name = "LblUdløbet"
        '
        'SpeedRinger
        '
        Me.SpeedRinger.Alignment = System.Windows.Forms.TickAlignment.BottomRight
        Me.SpeedRinger.ColorScheme.BarFillColor2 = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(167, Byte), Integer))
        resources.ApplyResources(Me.SpeedRinger, "SpeedRinger")
        Me.SpeedRinger.LabelVisible = False
        Me.SpeedRinger.Name = "SpeedRinger"
        '
        'BtnRemove
        '
        Me.BtnRemove.ColorTable = DevComponents.DotNetBar.eButtonColor.Magenta
        resources.ApplyResources(Me.BtnRemove, "BtnRemove")
        Me.BtnRemove.Name = "BtnRemove"
        '
        'SideNavPanel4
        '
        Me.SideNavPanel4.Caption = "SideNavPanel4"
        Me.SideNavPanel4.Controls.Add(Me.ComboLanguage)
        resources.ApplyResources(Me.SideNavPanel4, "SideNavPanel4")
        Me.SideNavPanel4.Location = New System.Drawing.Point(205, 1)
        Me.SideNavPanel4.Name = "SideNavPanel4"
        Me.SideNavPanel4.SideNav = Me.SideNav1
        '
        'ComboLanguage
        '
        Me.ComboLanguage.DisplayMember = "Text"
        Me.ComboLanguage.FormattingEnabled = True
        Me.ComboLanguage.ItemHeight = 14
        Me.ComboLanguage.Items.AddRange(New Object() {Me.da, Me.en, Me.de})
        resources.ApplyResources(Me.ComboLanguage, "ComboLanguage")
        Me.ComboLanguage.Name = "ComboLanguage"
        '
        'da
        '
        Me.da.Name = "da"
        resources.ApplyResources(Me.da, "da")
        '
        'en
        '
        Me.en.Name = "en"
        resources.ApplyResources(Me.en, "en")
        '
        'de
        '
        Me.de.Name = "de"
        resources.ApplyResources(Me.de, "de")
        '
        'TabLanguage
        '
        resources.ApplyResources(Me.TabLanguage, "TabLanguage")
        Me.TabLanguage.Name = "TabLanguage"
        Me.TabLanguage.Panel = Me.SideNavPanel4
        '
        'FrmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.SideNav1)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.Name = "FrmMain"
        Me.SideNav1.ResumeLayout(False)
        Me.SideNavPanel1.ResumeLayout(False)
        Me.SideNavPanel2.ResumeLayout(False)
        Me.SideNavPanel3.ResumeLayout(False)
        CType(Me.PicPlugininstalleret, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLampeinstalleret, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic3CXInstalleret, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLicensinstalleret, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenseCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SideNavPanel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SideNav1 As DevComponents.DotNetBar.Controls.SideNav
    Friend WithEvents SideNavPanel1 As DevComponents.DotNetBar.Controls.SideNavPanel
    Private WithEvents SideNavItem1 As DevComponents.DotNetBar.Controls.SideNavItem
    Friend WithEvents Separator1 As DevComponents.DotNetBar.Separator
    Private WithEvents TabHome As DevComponents.DotNetBar.Controls.SideNavItem
    Private WithEvents styleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents SideNavPanel2 As DevComponents.DotNetBar.Controls.SideNavPanel
    Private WithEvents SideNavItem3 As DevComponents.DotNetBar.Controls.SideNavItem
    Friend WithEvents SideNavPanel3 As DevComponents.DotNetBar.Controls.SideNavPanel
    Private WithEvents SideNavItem4 As DevComponents.DotNetBar.Controls.SideNavItem
    Friend WithEvents ColorLedig As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ColorOptaget As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnTestLedig As DevComponents.DotNetBar.ButtonX
    Friend WithEvents BtnTestOptaget As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Btn_AddPlugin As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Btn_RemovePlugin As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lbl3cxphoneinstalled As DevComponents.DotNetBar.LabelX
    Friend WithEvents PicLicensinstalleret As System.Windows.Forms.PictureBox
    Friend WithEvents PicLampeinstalleret As System.Windows.Forms.PictureBox
    Friend WithEvents Pic3CXInstalleret As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX44 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Line6 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents LabelX50 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LicenseCheck As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX31 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TxtLicensekey As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtLicensinuse As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX47 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtAntalLicenser As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtver As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtLicensnøgle As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX16 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtbruger As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtLicenseType As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX17 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX45 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtstatus As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnActivate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Line1 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX9 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Line2 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents PicPlugininstalleret As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX10 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Btn_sluk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LblUdløbet As DevComponents.DotNetBar.LabelX
    Friend WithEvents BtnTestRinger As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ColorRinger As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX11 As DevComponents.DotNetBar.LabelX
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents SpeedRinger As DevComponents.DotNetBar.Controls.Slider
    Friend WithEvents BtnTestAway As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ColorAway As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX12 As DevComponents.DotNetBar.LabelX
    Friend WithEvents BtnTestLunch As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ColorLunch As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX13 As DevComponents.DotNetBar.LabelX
    Friend WithEvents BtnTestAway2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ColorAway2 As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX14 As DevComponents.DotNetBar.LabelX
    Friend WithEvents BtnRemove As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LicCheck As System.ComponentModel.BackgroundWorker
    Friend WithEvents SideNavPanel4 As DevComponents.DotNetBar.Controls.SideNavPanel
    Friend WithEvents ComboLanguage As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents da As DevComponents.Editors.ComboItem
    Friend WithEvents en As DevComponents.Editors.ComboItem
    Friend WithEvents de As DevComponents.Editors.ComboItem
    Friend WithEvents TabLanguage As DevComponents.DotNetBar.Controls.SideNavItem

End Class
