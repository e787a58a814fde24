' About dialog that shows a resource label followed by the executing assembly's version. Its OK
' button closes it, and each of its two link labels first hands a resource string to the shell to
' open, then closes it.
Imports System.Windows.Forms

Namespace [Shared]
Partial Class AboutForm

    Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
    End Sub

    Private Sub ButOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOK.Click
        Me.Close()
    End Sub

    Private Sub AboutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LabVersion.Text = StringResources.GetString(9957) + GetAssemblyVersion()
    End Sub

    Private Sub LabWebClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabWeb.Click
        OpenLink(StringResources.GetString(9974))
        Me.Close()

    End Sub

    Private Sub LabMailClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabMail.Click
        OpenLink(StringResources.GetString(10025))
        Me.Close()

    End Sub


    ''' <summary>
    ''' UseShellExecute lets the shell pick the handler for the target. Any start failure is
    ''' swallowed, and Finally disposes only the Process object, not what the shell launched.
    ''' </summary>
    Private Sub OpenLink(ByVal mlink As String)
        Dim prc As System.Diagnostics.Process = Nothing

        Try
            prc = New Process()
            prc.StartInfo.FileName = mlink ' chm, anything http, file location...
            prc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            prc.StartInfo.UseShellExecute = True
            prc.Start()
        Catch
        Finally
            If Not prc Is Nothing Then prc.Dispose()
            prc = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Returns a resource string instead when reading the version throws.
    ''' </summary>
    Private Function GetAssemblyVersion() As String
        Try
            Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

        Catch
            Return StringResources.GetString(10082)


        End Try
    End Function
End Class
End Namespace
