Imports System.Windows
Imports System.Management
Imports _3CX_InsideLampConfig.Language
Imports System.ComponentModel
Imports System.Globalization
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports System.Threading

''' <summary>
''' Main settings window for the status lamp: colour tests, plugin install and removal, licence
''' details and interface language. The lamp object is Shared and is created on BackgroundWorker1
''' once the form loads.
''' </summary>
Public Class FrmMain


    Public Shared blink1 As _3CXInside.Blink1.Blink1
    Private _initialized As Boolean
    Private Shared watcher As ManagementEventWatcher = Nothing
    Public Shared _usbDetector As New usbDetect
    Public Shared lang As String


    ''' <summary>
    ''' Initializes a new instance of the <see cref="FrmMain"/> class.
    ''' </summary>
    Public Sub New()

        ' The protocol flags are OR-ed, so TLS 1.0, 1.1 and 1.2 are all allowed for outgoing
        ' connections. The Load handler assigns the same value again.
        MyBase.New

        InitializeComponent()

        ' Declare ServicePointManager settings.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls

    End Sub


#Region " Load Form "
    ''' <summary>
    ''' Handles the Shown event of the Form1 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' VB And does not short-circuit, so both Validate and IsActivated are always called. The
        ' licence branches run only when validation fails while IsActivated is True; in every
        ' other case the info box is filled.
        If Not Security.Validate() And CType(Security.IsActivated, Boolean) Then

            ' IsActivateValue picks the licence state. Values 0 and 1 have their own handling, and
            ' any other value disables the form.
            Select Case CType(Security.IsActivateValue, Integer)

                ' Each case asks IsActivated again. In case 0, True only shows the user message,
                ' while False disables the form.
                Case 0

                    ' Not activated code.
                    If Security.IsActivated() Then
                        MsgBox(Security.GetUserMessage(), MsgBoxStyle.Information, "Information")
                    Else
                        Me.Enabled = False
                        If Not _initialized Then
                            ' Throwing from the Shown handler happens only while _initialized is
                            ' False. Otherwise the form stays open but disabled.
                            Throw New Exception("")
                        End If

                    End If

                ' Case 1 is the reverse of case 0: True disables the form, and False only shows
                ' the message.
                Case 1

                    ' Expired code.
                    If Security.IsActivated() Then
                        Me.Enabled = False
                        If Not _initialized Then
                            Throw New Exception("")
                        End If
                    Else
                        MsgBox(Security.GetUserMessage(), MsgBoxStyle.Information, "Information")
                    End If

                Case Else
                    ' Maybe corrupted license case.
                    Me.Enabled = False
                    If Not _initialized Then
                        Throw New Exception("")
                    End If

            End Select

        Else

            UpdateInfoBox()


        End If



    End Sub

#End Region

#Region "Form Closing event"

    ''' <summary>
    ''' Handles the event when the Form is closed.
    ''' </summary>
    ''' <param name="sender">The object sender.</param>
    ''' <param name="e">The Form Closing event arguments.</param>
    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Shutdown is called only when the licence is activated.
        If Security.IsActivated Then
            Security.Shutdown()
        End If

        ' blink1 is Nothing until BackgroundWorker1_DoWork has created it. The lamp is switched off
        ' before its object is disposed.
        blink1?.Off()
        blink1?.Dispose()


    End Sub
#End Region

#Region "Button Events"
    Private Sub BtnActivate_Click(sender As Object, e As EventArgs) Handles btnActivate.Click

        Security.Activate()

    End Sub
    Private Sub Btn_sluk_Click(sender As Object, e As EventArgs) Handles Btn_sluk.Click

        blink1?.Off()

    End Sub
    Private Sub PåtoolStripMenuItem_Click_1(sender As Object, e As EventArgs)
        blink1.Blink(0, 254, 128, 500, -1)
    End Sub
    Private Sub BtnTestLedigClick(sender As Object, e As EventArgs) Handles btnTestLedig.Click
        ' Every test button passes id 0 and goes through Blink. That way a missing lamp produces a
        ' message instead of a device call.
        Call Blink(0, Settings.Free.valueR, Settings.Free.valueG, Settings.Free.valueB)

    End Sub
    Private Sub BtnTestOptaget_Click(sender As Object, e As EventArgs) Handles BtnTestOptaget.Click
        Call Blink(0, Settings.Optaget.valueR, Settings.Optaget.valueG, Settings.Optaget.valueB)
    End Sub
    Private Sub BtnTestAway_Click(sender As Object, e As EventArgs) Handles BtnTestAway.Click
        Call Blink(0, Settings.Away.valueR, Settings.Away.valueG, Settings.Away.valueB)
    End Sub
    Private Sub BtnTestAway2_Click(sender As Object, e As EventArgs) Handles BtnTestAway2.Click
        Call Blink(0, Settings.aAway.valueR, Settings.aAway.valueG, Settings.aAway.valueB)
    End Sub
    Private Sub BtnTestLunch_Click(sender As Object, e As EventArgs) Handles BtnTestLunch.Click
        Call Blink(0, Settings.Lunch.valueR, Settings.Lunch.valueG, Settings.Lunch.valueB)
    End Sub
    Private Sub BtnTestRinger_Click(sender As Object, e As EventArgs) Handles BtnTestRinger.Click
        Call Blink(0, Settings.Ringing.valueR, Settings.Ringing.valueG, Settings.Ringing.valueB)
    End Sub
    Private Sub BtnRemove_Click(sender As Object, e As EventArgs) Handles BtnRemove.Click
        MessageBox.Show("Remove")
        Settings_Plugin.RemovePlugin()
    End Sub
    Private Sub Btn_AddPlugin_Click(sender As Object, e As EventArgs) Handles Btn_AddPlugin.Click
        Settings_Plugin.Install_Plugin()
    End Sub
    Private Sub Btn_RemovePlugin_Click(sender As Object, e As EventArgs) Handles Btn_RemovePlugin.Click
        Settings_Plugin.RemovePlugin()
    End Sub
#End Region


    ''' <summary>
    ''' Refreshes the license information when the home tab is clicked.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' We also monitor time left on the license (if it expires soon).
    ''' </remarks>
    Private Sub TabHome_Click(sender As Object, e As EventArgs) Handles TabHome.Click

        UpdateInfoBox()
        Me.Refresh()

    End Sub

#Region "Eventhandlers"
    ''' <summary>
    ''' Activate Application
    ''' </summary>
    Friend Sub OnActivate()

        'Update data
        UpdateInfoBox()

    End Sub
#End Region

#Region "LiCensing boxes"


    ''' <summary>
    ''' Updates the information group box with license details.
    ''' </summary>
    Private Sub UpdateInfoBox()

        If Security.IsActivated() Then
            ' Details are shown only for activation values other than 0 and 1, which are the
            ' not-activated and expired states in Form1_Shown.
            If Not (Security.IsActivateValue = 1 Or Security.IsActivateValue = 0) Then


                With Security.GetInfo()

                    ' Set the icons.
                    PicLicensinstalleret.Image = My.Resources.lightbulb_on
                    LabelX50.ForeColor = Color.White

                    txtLicensnøgle.Text = ".....-" & Settings_Lampe.Settings.ReadRegKey(Settings_Lampe.Settings.RegLicenseKey)
                    ' The ¤ marker is removed from the translated template before it is used as a
                    ' format string. {0} receives .Licenses.
                    txtLicenseType.Text = String.Format(ThreadingLanguage.GetString("LicNUMBER").Replace("¤", ""), .Licenses)
                    txtbruger.Text = .Name
                    txtver.Text = Application.ProductVersion
                    txtstatus.Text = ThreadingLanguage.GetString("LicActive")

                    Dim daysLeft As String = 2 & " " & ThreadingLanguage.GetString("LicDaysLeft")

                    If (Security.IsActivateValue = Security.NeverExpires) Then

                        daysLeft = "Infinited"

                    End If


                    ' {0} gets the activation count followed by the licence total, so 3
                    ' activations of 5 licences gives "3 (5)". {1} gets the days text.
                    txtLicensinuse.Text = String.Format(ThreadingLanguage.GetString("LicLicenseinuse").Replace("¤", ""), .ActivationsCount & " (" & .Licenses & ")", daysLeft)
                End With

            End If

        End If

    End Sub


#End Region

#Region "Blink with the settings from the Settings page"
    ''' <summary>
    ''' A easy to translate blink method to change the Blink settings here.
    ''' </summary>
    ''' <param name="id">The identifier.</param>
    ''' <param name="red">The red.</param>
    ''' <param name="green">The green.</param>
    ''' <param name="blue">The blue.</param>
    Private Sub Blink(ByVal id As Integer, ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer)

        ' Detect runs on every test, so a lamp unplugged after start-up, or a lamp object not yet
        ' made by BackgroundWorker1, gives a message instead of a call to Variablerne.BlinkLamp.
        Select Case blink1 IsNot Nothing AndAlso blink1.Detect()

            Case True

                Variablerne.BlinkLamp(id, red, green, blue)

            Case False
                MessageBox.Show(ThreadingLanguage.GetString("NoBlink1FoundForCustomization"))

        End Select

    End Sub

#End Region

#Region "Form icon"
    ''' <summary>
    ''' Changes the primary form icon.
    ''' </summary>
    ''' <param name="image">The image to show as icon.</param>
    Private Sub ChangeFormIcon(ByVal image As Image)

        ' Invoke runs the icon change on the UI thread, so this method can be called from any
        ' thread. A Nothing image leaves the icon unchanged.
        Me.Invoke(New MethodInvoker(Sub()
                                        If image IsNot Nothing Then
                                            Using bitmap As New Bitmap(image)
                                                Me.Icon = System.Drawing.Icon.FromHandle(bitmap.GetHicon())
                                            End Using
                                        End If
                                    End Sub))

    End Sub
#End Region

#Region "USB detection"
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' This event will be raised on the worker thread when the worker starts
        ' Set background process @ Criticel priority to maximise speed  
        Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Highest
        ' blink1 is Shared and is assigned on this worker thread. Every handler that uses it
        ' relies on this having completed.
        blink1 = New _3CXInside.Blink1.Blink1()

    End Sub

#End Region

#Region "Language for selected color can clicked"
    ''' <summary>
    ''' Handles the Click event of the color buttons for translation.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub Controls_Language_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    ColorAway2.SelectedColorChanged,
    ColorAway.SelectedColorChanged,
    ColorLedig.SelectedColorChanged,
    ColorLunch.SelectedColorChanged,
    ColorOptaget.SelectedColorChanged,
    ColorRinger.SelectedColorChanged,
    ComboLanguage.SelectedIndexChanged

        ' One handler serves both the language combo and the colour pickers, and TryCast decides
        ' which part runs. A sender that is neither does nothing.
        Dim languageBox As ComboBoxEx = TryCast(sender, ComboBoxEx)
        If languageBox IsNot Nothing Then

            ' Select Case True compares the selected item by reference against the da, en and de
            ' ComboItem instances. Any other item falls back to en-US.
            Select Case True

                Case languageBox.SelectedItem Is da
                    ' Set a temporary culture for this thread:
                    SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("da-DK"))

                Case languageBox.SelectedItem Is en
                    ' Set a temporary culture for this thread:
                    SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("en-US"))

                Case languageBox.SelectedItem Is de
                    ' Set a temporary culture for this thread:
                    SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("de-DE"))

                Case Else

                    ' Set a temporary culture for this thread:
                    SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("en-US"))

            End Select

        End If

        Dim colorButton As ColorPickerButton = TryCast(sender, ColorPickerButton)
        If colorButton IsNot Nothing Then
            ChangeFormIcon(colorButton.Image)
        End If

    End Sub

    ''' <summary>
    ''' Sets the default thread current culture.
    ''' </summary>
    ''' <param name="paCulture">The culture.</param>
    Sub SetDefaultThreadCurrentCulture(paCulture As CultureInfo)
        ' The default for new threads, and this thread's cultures, which RecursiveControlLang reads
        ' to translate the controls.
        CultureInfo.DefaultThreadCurrentCulture = paCulture
        Thread.CurrentThread.CurrentCulture = paCulture
        Thread.CurrentThread.CurrentUICulture = paCulture
        RecursiveControlLang(New ComponentResourceManager(GetType(FrmMain)), Me.Controls)
    End Sub


#End Region

#Region "Util"
    ''' <summary>
    ''' Handles the DoWork event of the LicCheck control.
    ''' </summary>
    Private Sub LicCheck_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles LicCheck.DoWork

    End Sub

    ''' <summary>
    ''' Processes the keys features, we want the Enter key not to trigger a close of the form.
    ''' </summary>
    ''' <param name="m">The m.</param>
    ''' <returns></returns>
    Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean

        ' Override in the about box to explicitly prevent the default OK button behavior 
        ' when a multiline text box has the focus and Enter is pressed (versus clicking 
        ' the OK button). This is hack. Do not use for your own dialogs where enter should
        ' automatically trigger OK button.

        Return m.WParam.ToInt32() = Keys.Enter OrElse MyBase.ProcessKeyPreview(m)

    End Function
#End Region

#Region "Language"
    ''' <summary>
    ''' Loads the on initialize.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub LoadOnInitialize(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Declare ServicePointManager settings.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or
                                                          Net.SecurityProtocolType.Tls12 Or
                                                          Net.SecurityProtocolType.Tls

        ' AUTOLANGUAGE also starts BackgroundWorker1, which creates the lamp object.
        AUTOLANGUAGE()

    End Sub


    ''' <summary>
    ''' Autoes the language.
    ''' </summary>
    Private Sub AUTOLANGUAGE()


        '  Start the background worker to detect USB devices.
        BackgroundWorker1.RunWorkerAsync()

        ' Select initial language for Interface
        ComboLanguage.SelectedItem = ComboLanguage.Items.Cast(Of ComboItem)().FirstOrDefault(Function(item) item.Name = System.Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName)


        ' The installed OS UI culture sets the default culture after the combo selection made just
        ' above. A name that matches neither check gives en-US.
        If CultureInfo.InstalledUICulture.EnglishName = "Danish (Denmark)" Then

            'Set language
            'Set Tabel with default language
            SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("da-DK"))


        ElseIf CultureInfo.InstalledUICulture.EnglishName = "German (Germany)" Then

            SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("de-DE"))

        Else
            'If USER computer is not Danish or German set Default language to English
            SetDefaultThreadCurrentCulture(CultureInfo.CreateSpecificCulture("en-US"))
        End If


    End Sub

    ''' <summary>
    ''' Recursives the control lang.
    ''' </summary>
    ''' <param name="resources">The resourcemanager instance.</param>
    ''' <param name="controls">The control collection list of controls.</param>

    Private Shared Sub RecursiveControlLang(ByVal resources As ComponentModel.ComponentResourceManager, ByVal controls As Control.ControlCollection)

        'Fore every control in the controls collection list.
        For Each con As Control In controls

            ' Resources are looked up by each control's Name, so renaming a control loses its
            ' translated values. The recursion reaches controls nested inside panels.
            resources.ApplyResources(con, con.Name, CultureInfo.CurrentUICulture)
            RecursiveControlLang(resources, con.Controls)
        Next

    End Sub

#End Region



End Class
