Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports _3CX_InsideLampConfig
Imports _3CX_InsideLampConfig.Language
Imports _3CX_InsideLampConfig.Settings_Lampe

''' <summary>
''' The lamp program as its window joins it, under Xvfb, with the blink(1) stand-in and the licence
''' server pointed at the tests' scripted server (which counts what reaches it).
''' </summary>
Public Class ProgramTests
  Implements IClassFixture(Of TestServers), IDisposable

  ''' <summary>
  ''' Drives the lamp program's main window end to end: each test opens the window, clicks side
  ''' items and buttons, then checks the lamp state file, the message boxes, the registry settings
  ''' or the request count of the shared scripted server. Before any window exists, the constructor
  ''' does three things: it points the licence server setting at the scripted server's Validator
  ''' endpoint, sets the phone folder to a fresh temporary directory, and sends the lamp's output to
  ''' a temporary state file through an environment variable. Dispose undoes this: it closes any
  ''' open window, deletes the three registry values the tests write, clears the variable and
  ''' restores both thread cultures.
  ''' </summary>
  Private ReadOnly _servers As TestServers
  ''' <summary>
  ''' Temporary file that gets the lamp's state once the constructor names it in the environment
  ''' variable; Lamp() reads it back, trimmed.
  ''' </summary>
  Private ReadOnly _lamp As String = Path.GetTempFileName()
  Private ReadOnly _phoneFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
  Private _window As FrmMain
  ''' <summary>
  ''' Captured when the instance is built, before a test can change them, so Dispose can restore
  ''' both cultures even after a test switched language.
  ''' </summary>
  Private ReadOnly _cultures As CultureInfo() = {Threading.Thread.CurrentThread.CurrentCulture, Threading.Thread.CurrentThread.CurrentUICulture}

  Public Sub New(servers As TestServers)
    _servers = servers
    Settings.WriteRegKey("LicenceServer", New Uri(servers.Scripted, "Validator").ToString())
    Settings.WriteRegKey(Settings_Plugin.RegPhoneFolder, _phoneFolder)
    Environment.SetEnvironmentVariable(_3CXInside.Blink1.Blink1.StateFileVariable, _lamp)
    ' Clearing the default culture stops a default set by another test from deciding the language
    ' this window starts in.
    CultureInfo.DefaultThreadCurrentCulture = Nothing
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    If _window IsNot Nothing AndAlso Not _window.IsDisposed Then
      _window.Close()
    End If
    ' CreateSubKey opens the key or creates it, so cleanup works when no test wrote to it;
    ' DeleteValue with False ignores absent values.
    Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(Settings.RegistryPath)
      For Each name In {"LicenceServer", Settings_Plugin.RegPhoneFolder, "Free"}
        key.DeleteValue(name, False)
      Next
    End Using
    Environment.SetEnvironmentVariable(_3CXInside.Blink1.Blink1.StateFileVariable, Nothing)
    Threading.Thread.CurrentThread.CurrentCulture = _cultures(0)
    Threading.Thread.CurrentThread.CurrentUICulture = _cultures(1)
  End Sub

  Private Function OpenWindow() As FrmMain
    _window = New FrmMain()
    _window.Show()
    ' Pumps messages until the lamp object exists and at least 300 ms have passed, giving up 10 s
    ' after that mark; the window is returned either way, so a missing lamp shows up in the test's
    ' own assertions.
    Dim shown As Date = Date.Now.AddMilliseconds(300)
    While (FrmMain.blink1 Is Nothing OrElse Date.Now < shown) AndAlso Date.Now < shown.AddSeconds(10)
      Application.DoEvents()
    End While
    Return _window
  End Function

  Private Sub ClickSideItem(text As String)
    ' Single throws unless exactly one side button carries the text; labels follow the chosen
    ' language, which is why a test clicks "Farver" after switching.
    _window.SideNav1.Controls.OfType(Of Button)().Single(Function(b) b.Text = text).PerformClick()
  End Sub

  ''' <summary>
  ''' Runs the action and answers each message box it shows, returning their texts.
  ''' </summary>
  Private Shared Function Told(action As Action) As List(Of String)
    Dim texts As New List(Of String)
    ' The box's form type and its text field are not public in the Windows Forms implementation in
    ' use, so both are reached by reflection.
    Dim boxType As Type = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
    ' A Windows Forms timer ticks on the UI thread inside the modal loop a box runs, so each tick
    ' can record and close boxes while action is still blocked; texts come back in the order the
    ' boxes were closed.
    Using timer As New Timer() With {.Interval = 50}
      AddHandler timer.Tick, Sub()
                               For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType() Is boxType).ToList()
                                 texts.Add(CStr(boxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                 box.Close()
                               Next
                             End Sub
      timer.Start()
      action()
    End Using
    Return texts
  End Function

  Private Function Lamp() As String
    Return File.ReadAllText(_lamp).Trim()
  End Function

  <Fact>
  Public Sub StartOpensTheFourPanelsAndMakesTheLamp()
    OpenWindow()
    Assert.Equal(4, _window.SideNav1.SideNavPanels.Count)
    Assert.True(_window.SideNavPanel1.Visible)
    Assert.NotNull(FrmMain.blink1)
  End Sub

  <Fact>
  Public Sub UnlicensedWindowStaysUsableWithEmptyDetailsOnShownAndOnHomeClick()
    OpenWindow()
    Assert.True(_window.Enabled)
    Assert.Equal(String.Empty, _window.txtbruger.Text)
    ClickSideItem("Home")
    Assert.True(_window.Enabled)
    Assert.Equal(String.Empty, _window.txtstatus.Text)
    ' No licence was activated in this run, so the activation value is 0 and the user message is
    ' the not-activated text.
    Assert.Equal(0, _3CX_InsideLampConfig.Security.IsActivateValue)
    Assert.Equal(ThreadingLanguage.GetString("LicNotActivated"), _3CX_InsideLampConfig.Security.GetUserMessage())
  End Sub

  <Fact>
  Public Sub EachTestButtonShowsItsStatusColourAndOffTurnsTheLampOff()
    ' Stored before the window opens, this custom free colour must come out as rgb(1,2,3); the
    ' other five buttons keep their default colours.
    Settings.WriteRegKey("Free", "1,2,3")
    OpenWindow()
    ClickSideItem("Colours")
    Dim expected As New Dictionary(Of Button, String) From {
      {_window.btnTestLedig, "rgb(1,2,3)"}, {_window.BtnTestOptaget, "rgb(255,0,0)"}, {_window.BtnTestAway, "rgb(255,255,0)"},
      {_window.BtnTestAway2, "rgb(255,128,0)"}, {_window.BtnTestLunch, "rgb(0,0,255)"}, {_window.BtnTestRinger, "rgb(255,0,255)"}}
    For Each pair In expected
      ' The file is checked after every click, so each button is matched to its own colour, not
      ' just to the last one written.
      pair.Key.PerformClick()
      Assert.Equal("blink(1) 0: " & pair.Value & " times -1", Lamp())
    Next

    ClickSideItem("Home")
    _window.Btn_sluk.PerformClick()
    Assert.Equal("blink(1): off", Lamp())
  End Sub

  <Fact>
  Public Sub WithoutALampTheTestTellsSoInThePickedLanguage()
    ' With the state-file variable cleared before the window opens, no lamp is found, and a test
    ' button answers with a message box.
    Environment.SetEnvironmentVariable(_3CXInside.Blink1.Blink1.StateFileVariable, Nothing)
    OpenWindow()
    ClickSideItem("Colours")
    Assert.Equal({"No blink(1) lamp was found. Plug in the lamp to test the colours."}, Told(AddressOf _window.btnTestLedig.PerformClick))

    ClickSideItem("Language")
    _window.ComboLanguage.SelectedItem = _window.da
    ' Texts switch as soon as the language is picked; from here on, side items must be found by
    ' their Danish labels.
    Assert.Equal("Sluk lampen", _window.Btn_sluk.Text)
    ClickSideItem("Farver")
    Dim danish = {"Der blev ikke fundet nogen blink(1)-lampe. Sæt lampen i for at teste farverne."}
    Assert.Equal(danish, Told(AddressOf _window.BtnTestLunch.PerformClick))
    _window.Close()

    ' a Danish system starts in Danish (Mono keeps the system's culture in default_current_culture)
    Dim system As FieldInfo = GetType(CultureInfo).GetField("default_current_culture", BindingFlags.NonPublic Or BindingFlags.Static)
    Dim was As Object = system.GetValue(Nothing)
    ' Replacing the static field changes the culture a new window starts in; Finally restores it
    ' so later tests start from the system culture again.
    system.SetValue(Nothing, New CultureInfo("da-DK"))
    Try
      OpenWindow()
      ClickSideItem("Farver")
      Assert.Equal(danish, Told(AddressOf _window.btnTestLedig.PerformClick))
    Finally
      system.SetValue(Nothing, was)
    End Try
  End Sub

  <Fact>
  Public Sub PickingAColourGivesTheWindowThatIcon()
    OpenWindow()
    ClickSideItem("Colours")
    _window.ColorOptaget.SelectedColor = Color.FromArgb(255, 10, 200, 30)
    ' The icon is drawn in the picked colour, so the pixel at (8,8) must equal the exact ARGB
    ' value chosen.
    Assert.Equal(Color.FromArgb(255, 10, 200, 30), _window.Icon.ToBitmap().GetPixel(8, 8))
  End Sub

  <Fact>
  Public Sub PluginIsInstalledAndRemovedAndEachOutcomeIsTold()
    OpenWindow()
    Dim installed As String = Path.Combine(_phoneFolder, Configuration.PluginName)
    Assert.Equal({"The phone plug-in is installed in " & _phoneFolder & "."}, Told(AddressOf _window.Btn_AddPlugin.PerformClick))
    Assert.True(File.Exists(installed))
    Assert.Equal({"The phone plug-in is removed from " & _phoneFolder & "."}, Told(AddressOf _window.Btn_RemovePlugin.PerformClick))
    Assert.False(File.Exists(installed))
    ' The file is already gone, so this button shows two boxes: first one reading "Remove", then
    ' the not-installed notice.
    Assert.Equal({"Remove", "The phone plug-in is not installed in " & _phoneFolder & "."}, Told(AddressOf _window.BtnRemove.PerformClick))
  End Sub

  <Fact>
  Public Sub MissingPhoneFolderOrPluginFileIsToldNotThrown()
    ' Deleting the empty temporary folder makes both plug-in calls tell the missing folder instead
    ' of throwing.
    Directory.Delete(_phoneFolder)
    Dim missing = "The phone program's folder " & _phoneFolder & " was not found."
    Assert.Equal({missing}, Told(AddressOf Settings_Plugin.Install_Plugin))
    Assert.Equal({missing}, Told(AddressOf Settings_Plugin.RemovePlugin))

    Dim plugin As String = Path.Combine(Utility.AppRootPath, Configuration.PluginName)
    ' The packaged plug-in file is moved aside only for the install check; Finally moves it back
    ' so later tests still find it.
    File.Move(plugin, plugin & ".away")
    Try
      Assert.Equal({"The plug-in file " & plugin & " is missing."}, Told(AddressOf Settings_Plugin.Install_Plugin))
    Finally
      File.Move(plugin & ".away", plugin)
    End Try
  End Sub

  <Fact>
  Public Sub ActivateTellsAnEmptyOrMalformedKeyAndSendsNothing()
    OpenWindow()
    ClickSideItem("Licence")
    ' Requests counts calls on the one ScriptedServer the class fixture shares, so the test
    ' compares with the count before it rather than with zero.
    Dim before As Integer = _servers.Answers.Requests
    Dim wndProc As MethodInfo = GetType(TextBox).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
    ' Typing is simulated by sending WM_CHAR (0x102) messages straight to the TextBox's WndProc;
    ' the carriage return must not reach the text, which stays "AB".
    For Each typed In "AB" & vbCr
      wndProc.Invoke(_window.TxtLicensekey, {Message.Create(_window.TxtLicensekey.Handle, &H102, New IntPtr(AscW(typed)), IntPtr.Zero)})
    Next
    Assert.Equal("AB", _window.TxtLicensekey.Text)
    _window.TxtLicensekey.Text = "   "
    Assert.Equal({"Type a licence key first."}, Told(AddressOf _window.btnActivate.PerformClick))
    _window.TxtLicensekey.Text = "BCDFG-HJKLN-PQRST-VWYZM-X2345-6789A"
    ' Six groups of five characters look like a key, but this one is refused locally, so no
    ' request reaches the server.
    Assert.Equal({"This is not a licence key of this program."}, Told(AddressOf _window.btnActivate.PerformClick))
    Assert.Equal(before, _servers.Answers.Requests)
    Assert.Equal(String.Empty, _window.txtLicensnøgle.Text)
    Assert.False(_3CX_InsideLampConfig.Security.IsActivated())
  End Sub

  <Fact>
  Public Sub ClosingReleasesNoUsageWhenNotActivatedAndTurnsTheLampOff()
    OpenWindow()
    Dim before As Integer = _servers.Answers.Requests
    _window.Close()
    ' Closing writes the off state; Shutdown then sends nothing, because no licence was activated.
    Assert.Equal("blink(1): off", Lamp())
    _3CX_InsideLampConfig.Security.Shutdown()
    Assert.Equal(before, _servers.Answers.Requests)
  End Sub

  <Fact>
  Public Sub StatusColoursFallBackToTheirDefaults()
    Settings.WriteRegKey("Free", "300,0,0")
    ' 300 is outside 0 to 255, so the whole stored triple is dropped and Free falls back to
    ' 0,255,0; "7, 8,9" shows that spaces after commas are accepted.
    Assert.Equal({0, 255, 0}, {Settings.Free.valueR, Settings.Free.valueG, Settings.Free.valueB})
    Settings.WriteRegKey("Free", "7, 8,9")
    Assert.Equal({7, 8, 9}, {Settings.Free.valueR, Settings.Free.valueG, Settings.Free.valueB})
  End Sub

  <Fact>
  Public Sub TextsFallBackToEnglish()
    ' French has no texts of its own, so the English one comes back, while German has its own; the
    ' default is cleared at the end for later tests.
    CultureInfo.DefaultThreadCurrentCulture = CultureInfo.CreateSpecificCulture("fr-FR")
    Assert.Equal("The licence is activated.", ThreadingLanguage.GetString("LicActivated"))
    CultureInfo.DefaultThreadCurrentCulture = CultureInfo.CreateSpecificCulture("de-DE")
    Assert.Equal("Die Lizenz ist aktiviert.", ThreadingLanguage.GetString("LicActivated"))
    CultureInfo.DefaultThreadCurrentCulture = Nothing
  End Sub

End Class
