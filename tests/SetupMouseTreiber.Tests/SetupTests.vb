Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports SetupMouseTreiber
Imports Xunit

''' <summary>
''' Drives the real Form1 on the X display, in this process and as the built program, against the
''' pnputil.exe stand-in. The registry lives in a temporary MONO_REGISTRY_PATH, and each test runs
''' in its own working directory. One class, so the tests never run in parallel.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh instance. The constructor empties the package store and copies
    ''' pnputil.exe, the built program and the System.*.dll files into a new temporary directory
    ''' that becomes the current directory, and Dispose removes it again. In-process tests build
    ''' Form1 through ShowWizard, press its buttons by control name and pump messages. RunSetup
    ''' starts the built program under mono, optionally as another user or with another TMPDIR.
    ''' Outcomes are read from the registry through RegisteredProviders, from the status text, from
    ''' the first pixel of each step's picture, and from the program's output and log files.
    ''' </summary>
    Private Const Packages As String = "SYSTEM\DriverDatabase\DriverPackages"
    ''' <summary>
    ''' Kept in lower case because RegisteredProviders lower-cases what it reads, so the package
    ''' registered with "Eldenor Systemtechnik GmbH &amp; Co.KG" compares equal to this.
    ''' </summary>
    Private Const Provider As String = "eldenor systemtechnik gmbh & co.kg"
    Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' ARGB values expected at pixel (0,0) of a step's PictureBox: Green after the step succeeded,
    ''' Red after it failed.
    ''' </summary>
    Private Shared ReadOnly Green As Integer = Color.FromArgb(0, 160, 0).ToArgb()
    Private Shared ReadOnly Red As Integer = Color.FromArgb(224, 0, 0).ToArgb()
    ''' <summary>
    ''' A field initializer, so every test instance gets its own new random directory under the temp
    ''' path.
    ''' </summary>
    Private ReadOnly workDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private form As Form1

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
    End Sub

    Public Sub New()
        ' throwOnMissing False lets the first test run while the store key does not yet exist.
        Registry.LocalMachine.DeleteSubKeyTree(Packages, False)
        ' The built program runs with workDir as its working directory, and
        ' InstallWithoutPnputilFails deletes the copy of pnputil.exe made here to take it away.
        For Each name In {"pnputil.exe", "SetupMouseTreiber.exe"}.Concat(Directory.GetFiles(Bin, "System.*.dll").Select(AddressOf Path.GetFileName))
            File.Copy(Path.Combine(Bin, name), Path.Combine(workDir, name))
        Next
        Environment.CurrentDirectory = workDir
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form?.Dispose()
        ' Leaves workDir before deleting it, so the process is not left in a removed directory for
        ' the next test.
        Environment.CurrentDirectory = Bin
        Directory.Delete(workDir, True)
    End Sub

    Private Sub ShowWizard()
        ' Tests that show the wizard twice get a new Form1 that starts again on the welcome page,
        ' after the registry has changed.
        form?.Dispose()
        form = New Form1()
        form.Show()
        ' Lets the form handle the messages queued by Show before the test reads its controls.
        Application.DoEvents()
    End Sub

    Private Function Ctl(name As String) As Control
        ' Controls(name) searches only the form's direct children, so a control placed inside a
        ' container would come back as Nothing.
        Return form.Controls(name)
    End Function

    Private Sub Press(name As String)
        DirectCast(Ctl(name), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Pumps the form's messages, which Form1's worker thread needs for its Invoke, until the status
    ''' box holds the text and the ended setup has enabled Close.
    ''' </summary>
    Private Function WaitForStatus(text As String) As String
        Dim deadline = Date.Now.AddSeconds(60)
        ' AndAlso binds tighter than OrElse, so the loop stops once both conditions hold or the
        ' minute is over. On timeout the current text is returned, and the caller's asserts then
        ' fail.
        Do Until Ctl("txtStatus").Text.Contains(text) AndAlso Ctl("bCancel").Enabled OrElse Date.Now > deadline
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return Ctl("txtStatus").Text
    End Function

    Private Function Picture(name As String) As Integer
        ' Only the top-left pixel is compared, against Green or Red.
        Return DirectCast(DirectCast(Ctl(name), PictureBox).Image, Bitmap).GetPixel(0, 0).ToArgb()
    End Function

    Private Function VisibleSetupRows() As Boolean()
        Return {"lSetUp1", "lSetUp2", "lSetUp3"}.Select(Function(n) Ctl(n).Visible).ToArray()
    End Function

    ''' <summary>
    ''' Provider values of the registered moufiltr.inf packages.
    ''' </summary>
    Private Function RegisteredProviders() As String()
        Using key = Registry.LocalMachine.OpenSubKey(Packages)
            If key Is Nothing Then Return {}
            Return key.GetSubKeyNames().Where(Function(n) n.StartsWith("moufiltr.inf_")).Select(
                Function(n)
                    Using package = key.OpenSubKey(n)
                        Return CStr(package.GetValue("Provider")).ToLower()
                    End Using
                End Function).ToArray()
        End Using
    End Function

    Private Sub RegisterPackage(packageProvider As String)
        ' Always the same key with a made-up hash and no published name. A second call overwrites
        ' its Provider: after "Other Vendor" then the mixed-case name, one package with the second
        ' value remains.
        Using key = Registry.LocalMachine.CreateSubKey($"{Packages}\moufiltr.inf_amd64_0123456789abcdef")
            key.SetValue("Provider", packageProvider)
        End Using
    End Sub

    ''' <summary>
    ''' Next, Install, and the status box once the install data is deleted, the last step. Close is
    ''' checked before messages are pumped, so the worker can't have ended the setup through Invoke.
    ''' </summary>
    Private Function InstallThroughWizard() As String
        ShowWizard()
        Press("bNext")
        ' PerformClick rather than Press, since Press would pump messages before Close is checked.
        DirectCast(Ctl("bInstall"), Button).PerformClick()
        Assert.False(Ctl("bCancel").Enabled, "Close while the install runs")
        Return WaitForStatus("Successful deleted Install-Data")
    End Function

    ''' <summary>
    ''' Runs the built program in the working directory, killing it after a minute; returns its exit
    ''' code, standard output and log file.
    ''' </summary>
    Private Function RunSetup(args As String, Optional user As String = Nothing, Optional tempFolder As String = Nothing) As (ExitCode As Integer, Output As String, Log As String)
        Dim command = $"SetupMouseTreiber.exe {args}"
        ' runuser starts the program as the given user, which needs the test to run as root.
        Dim info = If(user Is Nothing, New ProcessStartInfo("mono", command), New ProcessStartInfo("runuser", $"-u {user} -- mono {command}"))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.WorkingDirectory = workDir
        ' TMPDIR decides what Path.GetTempPath returns to the program under mono, so the setup's
        ' temp files go there.
        If tempFolder IsNot Nothing Then info.EnvironmentVariables("TMPDIR") = tempFolder
        Using setup = Process.Start(info)
            ' After a kill, the second WaitForExit below makes sure the process has ended before
            ' ExitCode is read.
            If Not setup.WaitForExit(60000) Then setup.Kill()
            Dim output = setup.StandardOutput.ReadToEnd()
            setup.WaitForExit()
            ' Logs are read and deleted together, so each of several runs in one test, as in
            ' SilentInstallThenUninstallSucceedWithoutAWindow, sees only its own log.
            Dim log = String.Concat(Directory.GetFiles(workDir, "setup-log_*").Select(AddressOf File.ReadAllText))
            For Each logFile In Directory.GetFiles(workDir, "setup-log_*")
                File.Delete(logFile)
            Next
            Return (setup.ExitCode, output, log)
        End Using
    End Function

    <Fact>
    Public Sub WelcomePageShowsTheSilentHintAndHidesTheSetupControls()
        ShowWizard()

        Assert.Contains("""/silent"" ""/install"" or ""/uninstall""", Ctl("lWelcome").Text)
        Assert.True(Ctl("bNext").Enabled)
        Assert.False(Ctl("bBack").Enabled)
        Assert.All({"bInstall", "bUninstall", "lSetUp1", "pb1", "cbLog", "txtStatus"}, Sub(n) Assert.False(Ctl(n).Visible, n))
    End Sub

    <Fact>
    Public Sub NextOpensTheInstallPageAndBackReturns()
        ShowWizard()
        Press("bNext")

        Assert.Equal({"extract install-data", "install driver", "delete install-data"}, {"lSetUp1", "lSetUp2", "lSetUp3"}.Select(Function(n) Ctl(n).Text))
        Assert.Equal({True, True, True}, VisibleSetupRows())
        Assert.True(Ctl("bInstall").Enabled)
        Assert.False(Ctl("bUninstall").Enabled)

        Press("bBack")
        Assert.True(Ctl("bNext").Enabled)
        Assert.False(Ctl("bBack").Enabled)
        Assert.False(Ctl("txtStatus").Visible)
    End Sub

    <Fact>
    Public Sub NextOpensTheUninstallPageOnlyForThePackageOfOurProvider()
        ' A package of another provider must leave the wizard on the install page.
        RegisterPackage("Other Vendor")
        ShowWizard()
        Press("bNext")
        Assert.True(Ctl("bInstall").Enabled)

        ' Differs from Provider only in case, yet the wizard must take it as its own and offer the
        ' uninstall with only two step rows.
        RegisterPackage("Eldenor Systemtechnik GmbH & Co.KG")
        ShowWizard()
        Press("bNext")
        Assert.Equal("Uninstall driver", Ctl("lSetUp2").Text)
        Assert.Equal({True, True, False}, VisibleSetupRows())
        Assert.False(Ctl("pb3").Visible)
        Assert.True(Ctl("bUninstall").Enabled)
        Assert.False(Ctl("bInstall").Enabled)
    End Sub

    <Fact>
    Public Sub SilentAloneShowsTheUsageAndFails()
        Dim result = RunSetup("/silent")

        Assert.Equal(1, result.ExitCode)
        Assert.Contains("Wrong query to start in silent mode", result.Output)
    End Sub

    <Fact>
    Public Sub WizardInstallRegistersThePackageAndRemovesTheTempFiles()
        Dim status = InstallThroughWizard()
        Assert.Contains("installation successful.", status)
        Assert.Matches("-Output-+\s+Adding driver package:  moufiltr.inf[\s\S]*Published Name: +oem\d+\.inf\s+-+Output-", status)
        Assert.Equal({Green, Green, Green}, {"pb1", "pb2", "pb3"}.Select(AddressOf Picture))
        Assert.Equal("Close", Ctl("bCancel").Text)
        Assert.Equal({Provider}, RegisteredProviders())
        ' The in-process wizard uses this process's temp path, so the extracted files are looked
        ' for there.
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "moufiltr.inf")))
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "moufiltr.sys")))
    End Sub

    <Fact>
    Public Sub WizardUninstallRemovesThePackage()
        InstallThroughWizard()
        ' A fresh form is needed so Next sees the package that the first install registered.
        ShowWizard()
        Press("bNext")
        Press("bUninstall")

        Dim status = WaitForStatus("successful uninstalled")
        Assert.Matches("Found OEM entry: oem\d+\.inf", status)
        Assert.Matches("successful uninstalled oem\d+\.inf", status)
        Assert.Equal(Green, Picture("pb2"))
        Assert.Empty(RegisteredProviders())
    End Sub

    <Fact>
    Public Sub SilentInstallThenUninstallSucceedWithoutAWindow()
        ' A TMPDIR that does not exist makes the install fail. The exit code is still 0, and the
        ' log shows the install data deleted anyway.
        Dim noTempFolder = RunSetup("/silent /install", tempFolder:=Path.Combine(workDir, "missing"))
        Assert.Equal(0, noTempFolder.ExitCode)
        Assert.Contains("installation failed", noTempFolder.Log)
        Assert.Contains("Successful deleted Install-Data", noTempFolder.Log)

        Dim install = RunSetup("/silent /install")
        Assert.Equal(0, install.ExitCode)
        Assert.Contains("installation successful.", install.Log)
        ' The running message must be logged exactly once for a single silent install.
        Assert.Single(Regex.Matches(install.Log, "installation running"))
        Assert.Equal({Provider}, RegisteredProviders())

        Dim uninstall = RunSetup("/silent /uninstall")
        Assert.Equal(0, uninstall.ExitCode)
        Assert.Contains("Found OEM entry: oem", uninstall.Log)
        Assert.Empty(RegisteredProviders())
    End Sub

    <Fact>
    Public Sub InstallWithoutPnputilFails()
        ' Only the copy in workDir is removed, so the wizard finds no pnputil in its working
        ' directory and marks the driver step red.
        File.Delete(Path.Combine(workDir, "pnputil.exe"))

        Assert.Contains("installation failed", InstallThroughWizard())
        Assert.Equal(Red, Picture("pb2"))
        Assert.Empty(RegisteredProviders())
    End Sub

    <Fact>
    Public Sub SilentUninstallWithNothingInstalledFindsNoEntry()
        Dim result = RunSetup("/silent /uninstall")

        Assert.Equal(0, result.ExitCode)
        ' With an empty store, the uninstall still exits 0 and only logs that no entry was found.
        Assert.Contains("Couldn't find OEM-INF entry moufiltr.inf", result.Log)
    End Sub

    <Fact>
    Public Sub UserWhoIsNotAdministratorIsTurnedAway()
        ' Without /elevatedAttempt the refused run still exits 0. With it, the same message comes
        ' with exit code 1 and nothing is registered.
        Dim relaunch = RunSetup("/silent /install", "nobody")
        Assert.Equal(0, relaunch.ExitCode)
        Assert.Contains("The Setup needs administrator-rights.", relaunch.Output)

        Dim result = RunSetup("/silent /install /elevatedAttempt", "nobody")

        Assert.Equal(1, result.ExitCode)
        Assert.Contains("The Setup needs administrator-rights.", result.Output)
        Assert.Empty(RegisteredProviders())
    End Sub
End Class
