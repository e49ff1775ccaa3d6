' Runs a Windows Forms setup wizard that installs or removes a mouse filter driver with pnputil,
' either interactively or headless when started with /silent plus /install or /uninstall. On load
' it first relaunches itself elevated if needed. It then either hides the form and runs the
' requested action, or shows a welcome page whose Next button opens a setup page chosen by a
' registry check. Install and uninstall each run on a background task and report through
' UpdateStatus. UpdateStatus logs every message and, outside silent mode, marshals text and step
' icons onto the UI thread. Both tasks finish in EndSetup, which saves the log and then exits or
' enables Close.
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Principal
Imports System.Text.RegularExpressions

Public Class Form1

    ''' <summary>
    ''' Icon state for the step picture boxes. None is the default that leaves a picture box
    ''' unchanged.
    ''' </summary>
    Private Enum Status
        Load
        Success
        Fail
        None
    End Enum

    Private oem As String
    ''' <summary>
    ''' INF file name used three ways: as the name of the extracted file, as the prefix of
    ''' driver-database subkeys in IsDriverInstalled, and as the text searched for in pnputil's
    ''' enumeration output.
    ''' </summary>
    Private Const moufiltr As String = "moufiltr.inf"
    ''' <summary>
    ''' Separator line framing pnputil's captured standard output in the success messages.
    ''' </summary>
    Private Const placeholder As String = "--------------------------------------------Output--------------------------------------------"
    Private Const paramSilent As String = "/silent"
    Private Const paramInstall As String = "/install"
    Private Const paramUnInstall As String = "/uninstall"
    Private Const paramElevated As String = "/elevatedAttempt"
    ''' <summary>
    ''' Compared with lower-cased registry values and lower-cased pnputil output, so it must itself
    ''' stay all lower case to ever match.
    ''' </summary>
    Private Const provider As String = "eldenor systemtechnik gmbh & co.kg"
    Private Const adminIsNeeded As String = "The Setup needs administrator-rights."
    ''' <summary>
    ''' Shared cache filled by GetCachedPnputilPath. An empty result from a failed lookup is not
    ''' kept, so the lookup repeats on the next use.
    ''' </summary>
    Private Shared _pnputilPath As String = Nothing

    ''' <summary>
    ''' Silent mode is set before elevation because the elevation failure paths choose between log
    ''' or console output and message boxes by it. Contains matches arguments exactly and
    ''' case-sensitively, so '/Silent' would not count. When elevation relaunches, this instance
    ''' exits inside GetAdminRightsIfNotActive and never reaches the branch below.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim args As String() = Environment.GetCommandLineArgs()
        If args.Contains(paramSilent) Then
            Logger.SilentMode = True
        End If

        GetAdminRightsIfNotActive()

        If Logger.SilentMode Then
            SilentSafeInit()
            If args.Contains(paramInstall) Then
                InstallDriver()
            ElseIf args.Contains(paramUnInstall) Then
                UninstallDriver()
            Else
                ' Without an action flag, the silent run prints the expected arguments and exits
                ' with code 1.
                Console.WriteLine($"Wrong query to start in silent mode {vbCrLf}needed params:{vbCrLf}{vbTab}- ""{paramSilent}""{vbCrLf}{vbTab}- ""{paramInstall}"" or ""{paramUnInstall}"" ")
                Environment.Exit(1)
            End If
        Else
            OpenWelcomePage()
        End If
    End Sub


    ''' <summary>
    ''' Load runs before the form first appears, so Hide alone is not enough. Zero opacity, no
    ''' taskbar entry and the minimized state keep the window unseen once it is shown.
    ''' </summary>
    Private Sub SilentSafeInit()
        Hide()
        Opacity = 0
        ShowInTaskbar = False
        FormBorderStyle = FormBorderStyle.None
        WindowState = FormWindowState.Minimized
    End Sub


    ''' <summary>
    ''' Also used by Back. ToggleSetupElements(False) hides all setup controls and re-enables Next.
    ''' </summary>
    Private Sub OpenWelcomePage()
        lWelcome.Text = $"This Setup will install/UnInstall the BELRIZO Mouse-Driver. Click ""next"" To proceed{vbCrLf} Execute with ""{paramSilent}"" ""{paramInstall}"" or ""{paramUnInstall}"" in cmd for silent installation"
        bNext.Enabled = True
        ToggleSetupElements(False)
    End Sub

    ''' <summary>
    ''' Queries the registry each time the page opens, so after Back and Next the offered action
    ''' reflects the current install state. Only one of Install and Uninstall stays enabled.
    ''' </summary>
    Private Sub OpenSetUpPage()
        cbLog.Text = "Create log-data (Activate before install/uninstall !)"

        ToggleSetupElements(True)

        ' Status messages from this check land in txtStatus, which was just made visible.
        If (Not IsDriverInstalled(moufiltr)) Then
            UpdateInstallSetUpLabel()
            lWelcome.Text = "click 'install' to start the installation"
            bUninstall.Enabled = False
        Else
            UpdateUninstallSetUpLabel()
            lWelcome.Text = $"mouse-driver is already installed.{vbCrLf}click 'uninstall' to remove it"
            bInstall.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Switches between the two pages. When the setup controls are shown, Back is enabled and Next
    ''' is disabled, and the reverse when they are hidden.
    ''' </summary>
    Private Sub ToggleSetupElements(visible As Boolean)
        Dim gui_elements As Control() = {bInstall, bUninstall, lSetUp1, lSetUp2, lSetUp3, pb1, pb2, pb3, cbLog, txtStatus}

        For Each element In gui_elements
            element.Visible = visible
        Next
        bBack.Enabled = visible
        bNext.Enabled = Not visible
    End Sub

    Private Sub UpdateInstallSetUpLabel()
        lSetUp1.Text = "extract install-data"
        lSetUp2.Text = "install driver"
        lSetUp3.Text = "delete install-data"
    End Sub

    ''' <summary>
    ''' The uninstall flow has two steps, so the third label and icon are hidden.
    ''' ToggleSetupElements(True) shows them again on the next visit to the page.
    ''' </summary>
    Private Sub UpdateUninstallSetUpLabel()
        lSetUp1.Text = "Try to find OEM-INF entry "
        lSetUp2.Text = "Uninstall driver"
        lSetUp3.Visible = False
        pb3.Visible = False
    End Sub

    ''' <summary>
    ''' Locks every control that could start a second run, go back or close while the background
    ''' task works. Close returns only through EndSetup.
    ''' </summary>
    Private Sub DisableGuiElementsDuringSetUP()
        bInstall.Enabled = False
        bUninstall.Enabled = False
        bBack.Enabled = False
        bCancel.Enabled = False
        cbLog.Enabled = False
    End Sub

    Private Sub EnableCloseButton()
        bCancel.Enabled = True
        bCancel.Text = "Close"
    End Sub

    ''' <summary>
    ''' Status.None has no case here, so the current image stays.
    ''' </summary>
    Private Sub changePbStatus(ByVal pb As PictureBox, ByVal state As Status)
        Select Case state
            Case Status.Load
                pb.Image = My.Resources.loader
            Case Status.Success
                pb.Image = My.Resources.go
            Case Status.Fail
                pb.Image = My.Resources._stop
        End Select
    End Sub

    Private Sub BNext_Click(sender As Object, e As EventArgs) Handles bNext.Click
        OpenSetUpPage()
    End Sub

    Private Sub bBack_Click(sender As Object, e As EventArgs) Handles bBack.Click
        OpenWelcomePage()
    End Sub

    ''' <summary>
    ''' Controls are locked on the UI thread before InstallDriver returns, because the actual work
    ''' continues on a background task.
    ''' </summary>
    Private Sub BInstall_Click(sender As Object, e As EventArgs) Handles bInstall.Click
        DisableGuiElementsDuringSetUP()

        InstallDriver()
    End Sub

    Private Sub bUninstall_Click(sender As Object, e As EventArgs) Handles bUninstall.Click
        DisableGuiElementsDuringSetUP()

        UninstallDriver()
    End Sub


    Private Sub bCancel_Click(sender As Object, e As EventArgs) Handles bCancel.Click
        Application.Exit()
    End Sub

    Public Function IsAdministrator() As Boolean
        Dim identity = WindowsIdentity.GetCurrent()
        Dim principal = New WindowsPrincipal(identity)
        Return principal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Relaunches the same executable through the shell with the runas verb, which raises the
    ''' elevation prompt, then exits this process with code 0. The arguments, minus the program path
    ''' and any earlier elevation marker, are passed on with /elevatedAttempt appended. For example
    ''' '/silent /install' becomes '/silent /install /elevatedAttempt'.
    ''' </summary>
    Private Sub GetAdminRightsIfNotActive()
        Dim wasElevated As Boolean = Environment.GetCommandLineArgs().Contains(paramElevated)

        If (Not IsAdministrator()) Then
            If (wasElevated) Then
                StillNoAdminRightsForceApplicationToExit() 'prevent endless elevation-loop
            Else
                Dim originalArgs As IEnumerable(Of String) = Environment.GetCommandLineArgs().Skip(1)
                Dim filteredArgs As IEnumerable(Of String) = originalArgs.Where(Function(a) Not a.Equals(paramElevated, StringComparison.OrdinalIgnoreCase))
                Dim argString As String = String.Join(" ", filteredArgs) & " " & paramElevated
                Dim processInfo = New ProcessStartInfo(Application.ExecutablePath, argString) With {.UseShellExecute = True, .Verb = "runas"}
                Try
                    Process.Start(processInfo)
                    Environment.Exit(0)
                Catch ex As Exception
                    ' Start throws when the elevation prompt is declined or the launch fails. The
                    ' process then exits with code 1 after reporting.
                    If (Logger.SilentMode) Then
                        Logger.Log("Attempt to achieve admin-userrights failed.")
                        Logger.SaveLog()
                    Else
                        MessageBox.Show("Attempt to achieve admin-userrights failed.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    Environment.Exit(1)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached only in the relaunched instance. It exits with code 1 instead of relaunching again.
    ''' </summary>
    Private Sub StillNoAdminRightsForceApplicationToExit()
        If Logger.SilentMode Then
            Console.WriteLine(adminIsNeeded)
            Logger.Log(adminIsNeeded)
            Logger.SaveLog()
        Else
            MessageBox.Show($"{adminIsNeeded}{vbCrLf} User has not enough rights", "Use a different user", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Environment.Exit(1)
    End Sub


    ''' <summary>
    ''' Scans the subkeys of HKLM\SYSTEM\DriverDatabase\DriverPackages whose names begin with the
    ''' driver argument, case-insensitively, and accepts the first one that passes CheckProvider. A
    ''' missing key, no match or any exception all yield False, so the setup page then offers
    ''' installation.
    ''' </summary>
    Public Function IsDriverInstalled(driver As String) As Boolean
        UpdateStatus($"check Registry for {moufiltr}-entry...")

        Dim DriverPackagesPath As String = "SYSTEM\DriverDatabase\DriverPackages"

        Try
            Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(DriverPackagesPath)
                If Key Is Nothing Then
                    Return False
                Else
                    For Each subKeyName As String In Key.GetSubKeyNames
                        If subKeyName.StartsWith(driver, StringComparison.OrdinalIgnoreCase) AndAlso CheckProvider($"{DriverPackagesPath}\{subKeyName}") Then
                            UpdateStatus("Found registry-entry.")
                            Return True
                        End If
                    Next
                    UpdateStatus("Found no registry-entry.")
                End If
            End Using

        Catch ex As Exception
            UpdateStatus($"Failed to find {moufiltr}-entry in Registry")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Reads the package key's Provider string value, lower-cases it and compares it with the
    ''' provider constant. If the key cannot be opened it returns True, so the name-prefix match
    ''' alone decides. A missing Provider value makes ToLower throw, and IsDriverInstalled catches
    ''' that and reports not installed.
    ''' </summary>
    Private Function CheckProvider(path As String) As Boolean
        Using keyProvider As RegistryKey = Registry.LocalMachine.OpenSubKey(path)
            If (keyProvider IsNot Nothing) Then
                Dim providerValue As String = TryCast(keyProvider.GetValue("Provider"), String)
                If (providerValue.ToLower() = provider) Then
                    Return True
                End If
            Else
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Callable from the background tasks because all UI work goes through Invoke, which blocks the
    ''' caller until the UI thread has run it. The icon changes only when both a picture box and a
    ''' status other than None are passed.
    ''' </summary>
    Private Sub UpdateStatus(ByVal message As String, ByVal Optional newStatus As Status = Status.None, ByVal Optional pb As PictureBox = Nothing)
        Logger.Log(message)
        If Not Logger.SilentMode Then
            Me.Invoke(Sub()
                          If (txtStatus IsNot Nothing) Then
                              txtStatus.AppendText($"{Environment.NewLine}{DateTime.Now:HH:mm:ss} → {message}")
                              txtStatus.SelectionStart = txtStatus.TextLength
                              txtStatus.ScrollToCaret()
                          End If
                          If (Not pb Is Nothing AndAlso Not newStatus = Status.None) Then
                              changePbStatus(pb, newStatus)
                          End If
                      End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Returns at once. The task runs extraction, pnputil and cleanup in order, shown on pb1, pb2
    ''' and pb3.
    ''' </summary>
    Private Sub InstallDriver()
        Task.Run(Sub()
                     Dim infPath, catPath, sysPath As String
                     Try
                         If (Not ExtractInstallData(infPath, catPath, sysPath)) Then
                             ' Return inside the Try still passes through Finally, so cleanup and
                             ' EndSetup run on this path too.
                             Return
                         End If

                         ' If the pnputil lookup failed, the file name is empty and Process.Start
                         ' throws. The Catch then reports it on pb2.
                         Dim installProcess = StartPnputilProcess(infPath)

                         If (installProcess Is Nothing) Then
                             UpdateStatus("Couldn't start process.", Status.Fail, pb2)
                             Return
                         End If

                         UpdateStatus("installation running...", Status.Load, pb2)
                         installProcess.WaitForExit()

                         Dim output = installProcess.StandardOutput.ReadToEnd()
                         Dim errors = installProcess.StandardError.ReadToEnd()

                         ' Exit code 0 counts as success and shows the captured output between
                         ' separator lines. Any other code reports the code plus standard error.
                         If installProcess.ExitCode = 0 Then
                             UpdateStatus($"installation successful.{vbCrLf}{placeholder}{vbCrLf}{output}{vbCrLf}{placeholder}", Status.Success, pb2)
                         Else
                             UpdateStatus($"installation failed: {installProcess.ExitCode}{Environment.NewLine}{errors}", Status.Fail, pb2)
                         End If
                     Catch ex As Exception
                         UpdateStatus("installation failed: " & ex.Message, Status.Fail, pb2)
                     Finally
                         ' This runs whether installation succeeded, failed or threw, so the temp
                         ' files are removed in every case. EndSetup then saves the log, and exits
                         ' or enables Close.
                         DeleteInstallFiles(infPath, catPath, sysPath)
                         EndSetup()
                     End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' Runs pnputil directly with redirected streams and no window. The quotes keep a temp path
    ''' that contains spaces as a single argument.
    ''' </summary>
    Private Function StartPnputilProcess(infPath As String) As Process
        Return Process.Start(New ProcessStartInfo(GetCachedPnputilPath(), $"/add-driver ""{infPath}"" /install") With {
                                 .UseShellExecute = False,
                                 .CreateNoWindow = True,
                                 .RedirectStandardOutput = True,
                                 .RedirectStandardError = True
                                 })
    End Function

    ''' <summary>
    ''' Writes the INF, .cat and .sys resources together into the temp folder. The paths go out
    ''' through ByRef so the caller can delete whatever was written even if a later step throws.
    ''' Only the INF's existence is checked, and a write failure throws to InstallDriver's Catch
    ''' instead of returning False.
    ''' </summary>
    Private Function ExtractInstallData(ByRef infPath As String, ByRef catPath As String, ByRef sysPath As String) As Boolean
        UpdateStatus("Exctract Install-Data...", Status.Load, pb1)

        Dim sourceData As Byte() = My.Resources.moufiltr

        infPath = Path.Combine(Path.GetTempPath, moufiltr)
        File.WriteAllBytes(infPath, sourceData)

        Dim catData As Byte() = My.Resources.jstmouse
        catPath = Path.Combine(Path.GetTempPath, "jstmouse.cat")
        File.WriteAllBytes(catPath, catData)

        Dim sysData As Byte() = My.Resources.moufiltr1
        sysPath = Path.Combine(Path.GetTempPath, "moufiltr.sys")
        File.WriteAllBytes(sysPath, sysData)


        If Not File.Exists(infPath) Then
            UpdateStatus("Failed to extract Install-Data", Status.Fail, pb1)
            Return False
        Else
            UpdateStatus("Successful extracted Install-Data", Status.Success, pb1)
            Return True
        End If
    End Function

    ''' <summary>
    ''' The reported result is decided by the INF file alone.
    ''' </summary>
    Private Sub DeleteInstallFiles(infPath As String, catPath As String, sysPath As String)
        UpdateStatus("delete Install-Data...", Status.Load, pb3)
        ' A path stays unset when extracting threw before it was written.
        If infPath IsNot Nothing Then File.Delete(infPath)
        If sysPath IsNot Nothing Then File.Delete(sysPath)
        If catPath IsNot Nothing Then File.Delete(catPath)

        If Not File.Exists(infPath) Then
            UpdateStatus("Successful deleted Install-Data", Status.Success, pb3)
        Else
            UpdateStatus("Failed to deleted Install-Data", Status.Fail, pb3)
        End If
    End Sub

    ''' <summary>
    ''' Two steps: pb1 shows the lookup of the oemN.inf name, and pb2 shows the deletion. An empty
    ''' name ends the task early, but Finally still runs EndSetup.
    ''' </summary>
    Private Sub UninstallDriver()
        Task.Run(Sub()
                     Try
                         Dim oemName As String = GetOemInfName(moufiltr)

                         If String.IsNullOrEmpty(oemName) Then
                             UpdateStatus($"Couldn't find OEM-INF entry {moufiltr}", Status.Fail, pb1)
                             Return
                         End If

                         ' The package is removed by its published oemN.inf name rather than the
                         ' original INF name, because that is the name pnputil's /delete-driver
                         ' takes.
                         Dim uninstallProcess = StartUninstallProcess(oemName)
                         If (Not uninstallProcess Is Nothing) Then
                             UpdateStatus("uninstall running...", Status.Load, pb2)

                             uninstallProcess.WaitForExit()

                             Dim output = uninstallProcess.StandardOutput.ReadToEnd()
                             Dim errors = uninstallProcess.StandardError.ReadToEnd()

                             If uninstallProcess.ExitCode = 0 Then
                                 UpdateStatus($"successful uninstalled {oemName}.{vbCrLf}{placeholder}{vbCrLf}{output}{vbCrLf}{placeholder}", Status.Success, pb2)
                             Else
                                 UpdateStatus($"Failed to remove  {oemName}:{Environment.NewLine}{errors}", Status.Fail, pb2)
                             End If
                         Else
                             UpdateStatus("failed to start process", Status.Fail, pb2)
                         End If
                     Catch ex As Exception
                         UpdateStatus($"failed to uninstall: {ex.Message}", Status.Fail, pb2)
                     Finally
                         EndSetup()
                     End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' Runs on the background task. Silent mode always saves the log, and an interactive run saves
    ''' it only when the log box was ticked. That is why the box's text asks for it to be ticked
    ''' before starting.
    ''' </summary>
    Private Sub EndSetup()
        If (Logger.SilentMode OrElse (cbLog IsNot Nothing AndAlso cbLog.Checked)) Then
            Logger.SaveLog()
        End If

        If (Logger.SilentMode) Then
            Application.Exit()
        Else
            ' Close is enabled only now, so the wizard cannot be closed while the work runs.
            Me.Invoke(Sub() EnableCloseButton())
        End If

    End Sub

    ''' <summary>
    ''' Splits pnputil /enum-drivers output with a zero-width lookahead, so each chunk begins at an
    ''' 'oemN.inf' name and keeps the lines after it. A chunk qualifies when it contains both the
    ''' original INF name and the provider text, ignoring case. The oem name is then taken from its
    ''' start. Example: a chunk 'oem12.inf … moufiltr.inf … provider' returns 'oem12.inf'. No match
    ''' or an exception returns Nothing.
    ''' </summary>
    Public Function GetOemInfName(originalInfName As String) As String
        LogOrStatus($"🔍 Searching for OEM-INF entry for '{originalInfName}' via pnputil...", Status.Load, pb1)

        Try
            Using pnpProcess As Process = Process.Start(createGetPnpUtilEntrysProcessInfo(GetCachedPnputilPath()))
                ' Standard output is read to the end before waiting, so pnputil does not stall
                ' writing into a full pipe.
                Dim output As String = pnpProcess.StandardOutput.ReadToEnd()
                pnpProcess.WaitForExit()

                Dim entries = Regex.Split(output, "(?=oem\d+\.inf)", RegexOptions.IgnoreCase)

                For Each entry In entries
                    If EntryContainsDriverDetails(originalInfName, entry) Then
                        Dim oemMatch As Match = Regex.Match(entry, "oem\d+\.inf", RegexOptions.IgnoreCase)
                        If oemMatch.Success Then
                            LogOrStatus($"✅ Found OEM entry: {oemMatch.Value}", Status.Success, pb1)
                            Return oemMatch.Value
                        End If
                    End If
                Next
            End Using
        Catch ex As Exception
            LogOrStatus($"❌ Failed to find OEM entry: {ex.Message}", Status.Fail, pb1)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Silent mode only logs and skips the Invoke path. Otherwise UpdateStatus runs, which also
    ''' logs, so each message is logged once either way.
    ''' </summary>
    Private Sub LogOrStatus(message As String, Optional newStatus As Status = Status.None, Optional pb As PictureBox = Nothing)
        If (Logger.SilentMode) Then
            Logger.Log(message)
        Else
            UpdateStatus(message, newStatus, pb)
        End If
    End Sub

    Private Shared Function createGetPnpUtilEntrysProcessInfo(pnpUtil As String) As ProcessStartInfo
        Return New ProcessStartInfo(pnpUtil, "/enum-drivers") With {
            .RedirectStandardOutput = True,
            .RedirectStandardError = True,
            .UseShellExecute = False,
            .CreateNoWindow = True
        }
    End Function

    ''' <summary>
    ''' Uses the same launch settings as the install call. The paramUnInstall constant doubles as
    ''' pnputil's own /uninstall option, passed alongside /force.
    ''' </summary>
    Private Function StartUninstallProcess(oemName As String) As Process
        Return Process.Start(New ProcessStartInfo(GetCachedPnputilPath(), $"/delete-driver {oemName} {paramUnInstall} /force") With {
                                 .UseShellExecute = False,
                                 .Verb = "runas",
                                 .CreateNoWindow = True,
                                 .RedirectStandardOutput = True,
                                 .RedirectStandardError = True
                                                                  })
    End Function

    ''' <summary>
    ''' Every pnputil call goes through here, so the search and its status messages happen once per
    ''' run when the tool is found.
    ''' </summary>
    Public Function GetCachedPnputilPath() As String
        If (Not String.IsNullOrEmpty(_pnputilPath)) Then
            Return _pnputilPath
        Else
            _pnputilPath = GetPnputilPath()
            Return _pnputilPath
        End If
    End Function

    ''' <summary>
    ''' On 64-bit Windows a 32-bit process has System32 redirected, so it reaches the 64-bit pnputil
    ''' through the Sysnative alias. Other processes use the system folder directly. Returns an
    ''' empty string when the file is missing or the lookup throws.
    ''' </summary>
    Public Function GetPnputilPath() As String
        UpdateStatus("Try to find pnpUtil-path..")

        Try
            Dim systemPath As String

            If Environment.Is64BitOperatingSystem AndAlso Not Environment.Is64BitProcess Then
                systemPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "Sysnative")
            Else
                systemPath = Environment.GetFolderPath(Environment.SpecialFolder.System)
            End If
            Dim pnputilPath As String = Path.Combine(systemPath, "pnputil.exe")

            If (Not File.Exists(pnputilPath)) Then
                UpdateStatus($"Failed to find pnpUtil-path.{vbCrLf} path: {pnputilPath}")
                Return ""
            Else
                UpdateStatus($"found path: {pnputilPath}")
                Return pnputilPath
            End If
        Catch ex As Exception
            UpdateStatus($"Failed to find pnpUtil-path.{vbCrLf} exception: {ex.Message}")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Both checks are substring tests over the whole chunk, so either name may appear on any line
    ''' of that driver's block.
    ''' </summary>
    Private Function EntryContainsDriverDetails(originalInfName As String, entry As String) As Boolean
        Return entry.ToLower().Contains(originalInfName.ToLower()) AndAlso entry.ToLower().Contains(provider)
    End Function

End Class
