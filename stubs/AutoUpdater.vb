' Stand-in for the AutoUpdater.NET library, which no package registry here serves. It holds
' only the two members that Form1 calls. Start reads the update feed, an XML file such as
'   <item><version>1.1.0.0</version><url>https://host/FontConverter.exe</url></item>
' off the window's thread. When that version is newer than the running program's, it asks the
' user, downloads the file to the temp folder, starts it with Arguments and ends the program.
' A feed that can't be reached or read changes nothing and shows nothing.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml

Namespace Global.AutoUpdaterDotNET
    Public Class AutoUpdater
        ''' <summary>
        ''' Command line arguments for the downloaded program.
        ''' </summary>
        Public Shared Arguments As String

        Public Shared Sub Start(ByVal AppCastURL As String)
            Dim Worker As New Thread(Sub() CheckForUpdate(AppCastURL))
            Worker.IsBackground = True
            Worker.Start()
        End Sub

        Private Shared Sub CheckForUpdate(ByVal AppCastURL As String)
            Try
                Dim Feed As New XmlDocument
                Dim Client As New WebClient
                Feed.LoadXml(Client.DownloadString(AppCastURL))
                Dim NewVersion As New Version(Feed.SelectSingleNode("//version").InnerText.Trim)
                Dim Program As AssemblyName = Assembly.GetEntryAssembly.GetName
                If NewVersion <= Program.Version Then Return
                If MessageBox.Show("Version " & NewVersion.ToString & " is available. Update now?", _
                                   Program.Name, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
                Dim NewProgram As String = Path.Combine(Path.GetTempPath, Program.Name & ".exe")
                Client.DownloadFile(Feed.SelectSingleNode("//url").InnerText.Trim, NewProgram)
                ' Under Mono the copy finds the program's libraries through MONO_PATH.
                Dim Info As New ProcessStartInfo(NewProgram, Arguments)
                Info.UseShellExecute = False
                Info.EnvironmentVariables("MONO_PATH") = AppDomain.CurrentDomain.BaseDirectory
                Process.Start(Info)
                Environment.Exit(0)
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
