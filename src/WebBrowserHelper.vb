Imports Microsoft.Win32

''' <summary>
''' Demande au contrôle WebBrowser le rendu du navigateur le plus récent pour cet exécutable.
''' </summary>
Public Class WebBrowserHelper
    Public Shared Sub FixBrowserVersion()
        Dim nomexe As String = IO.Path.GetFileName(Application.ExecutablePath)
        Using cle As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
            cle.SetValue(nomexe, 11001, RegistryValueKind.DWord)
        End Using
    End Sub
End Class
