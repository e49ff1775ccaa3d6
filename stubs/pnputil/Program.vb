' Stand-in for Windows' pnputil.exe, which does not exist off Windows. It answers the three calls
' the setup makes (/add-driver, /enum-drivers, /delete-driver) and keeps its driver store where
' Windows keeps it: one subkey of HKLM\SYSTEM\DriverDatabase\DriverPackages per package, named
' "<inf name>_amd64_<hash of the INF>", holding Provider and the published name as default value.
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32

''' <summary>
''' Main opens the store key, creating it if needed, and dispatches on the lower-cased first
''' argument. /add-driver names the package from the INF's file name and the first 16 hex digits of
''' its SHA-1. It keeps the published name already stored for that INF, and otherwise takes the
''' lowest oemN.inf that FindPackage finds unused. Unlike Windows' pnputil, it copies no files into
''' the driver store and ignores every argument after the second, such as /install, /uninstall and
''' /force.
''' </summary>
Module Program
    Private Const StorePath As String = "SYSTEM\DriverDatabase\DriverPackages"
    Private Const Arch As String = "_amd64_"

    Function Main(args As String()) As Integer
        Using store As RegistryKey = Registry.LocalMachine.CreateSubKey(StorePath)
            Select Case If(args.Length > 0, args(0).ToLower(), "")
                Case "/add-driver"
                    Return AddDriver(store, args(1))
                Case "/enum-drivers"
                    For Each name In store.GetSubKeyNames()
                        Using package = store.OpenSubKey(name)
                            Console.WriteLine($"Published Name:     {package.GetValue("")}")
                            Console.WriteLine($"Original Name:      {name.Substring(0, name.IndexOf(Arch))}")
                            Console.WriteLine($"Provider Name:      {package.GetValue("Provider")}")
                            Console.WriteLine()
                        End Using
                    Next
                    Return 0
                Case "/delete-driver"
                    Try
                        store.DeleteSubKeyTree(FindPackage(store, args(1)))
                        Console.WriteLine($"Driver package {args(1)} deleted successfully.")
                        Return 0
                    Catch ex As Exception ' not found, or removed meanwhile by another call
                        Console.Error.WriteLine($"Failed to delete driver package: {args(1)} was not found.")
                        Return 2
                    End Try
                Case Else
                    Console.Error.WriteLine("Usage: pnputil /add-driver <inf> /install | /enum-drivers | /delete-driver <oemN.inf> [/uninstall] [/force]")
                    Return 1
            End Select
        End Using
    End Function

    Private Function AddDriver(store As RegistryKey, infPath As String) As Integer
        If Not File.Exists(infPath) Then
            Console.Error.WriteLine($"Failed to add driver package: {infPath} was not found.")
            Return 2
        End If
        Dim provider = ReadVersionValue(File.ReadAllLines(infPath), "Provider")
        If String.IsNullOrEmpty(provider) Then
            Console.Error.WriteLine($"Failed to add driver package: {infPath} names no Provider in [Version].")
            Return 1
        End If

        Dim hash As String
        Using sha = SHA1.Create()
            hash = BitConverter.ToString(sha.ComputeHash(File.ReadAllBytes(infPath))).Replace("-", "").ToLower().Substring(0, 16)
        End Using
        Dim name = $"{Path.GetFileName(infPath).ToLower()}{Arch}{hash}"

        Using package = store.CreateSubKey(name)
            Dim published = TryCast(package.GetValue(""), String)
            If published Is Nothing Then
                Dim n = 0
                Do
                    n += 1
                    published = $"oem{n}.inf"
                Loop While FindPackage(store, published) IsNot Nothing
                package.SetValue("", published)
            End If
            package.SetValue("Provider", provider)
            Console.WriteLine($"Adding driver package:  {Path.GetFileName(infPath)}")
            Console.WriteLine("Driver package added successfully.")
            Console.WriteLine($"Published Name:         {published}")
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' The value of a "key = value" line in the INF's [Version] section, without quotes.
    ''' </summary>
    Private Function ReadVersionValue(lines As String(), key As String) As String
        Dim inVersion = False
        For Each line In lines.Select(Function(l) l.Trim())
            If line.StartsWith("[") Then
                inVersion = line.Equals("[Version]", StringComparison.OrdinalIgnoreCase)
            ElseIf inVersion AndAlso line.Contains("=") AndAlso line.Split("="c)(0).Trim().Equals(key, StringComparison.OrdinalIgnoreCase) Then
                Return line.Substring(line.IndexOf("="c) + 1).Trim().Trim(""""c)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The subkey whose published name is oemName, or Nothing.
    ''' </summary>
    Private Function FindPackage(store As RegistryKey, oemName As String) As String
        Return store.GetSubKeyNames().FirstOrDefault(
            Function(name)
                Using package = store.OpenSubKey(name)
                    Return String.Equals(TryCast(package.GetValue(""), String), oemName, StringComparison.OrdinalIgnoreCase)
                End Using
            End Function)
    End Function
End Module
