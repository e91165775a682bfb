Imports System.Diagnostics

''' <summary>
''' Fermeture de Form1 et Quitter finissent par End : ils tournent dans un processus enfant du même
''' programme de test, puis un autre enfant relit les réglages au démarrage suivant.
''' </summary>
Module Fermeture
    Sub Reglages()
        Dim contact = "https://www.vendor.example/contactez-nous.php?avis=1"
        Lancer("fermer")
        Verifier(PagesOuvertes().Contains(contact), "page contact à la fermeture sans licence")
        Egal("cumul=True proximite=True", Lancer("relire").Trim(), "réglages relus par Form1_Load")
        Lancer("quitter")
        Verifier(PagesOuvertes().Contains("https://www.vendor-site.example/contactez-nous.php?avis=1"), "page contact de Quitter")
        Egal("cumul=True proximite=False", Lancer("relire").Trim(), "Quitter enregistre proximite")
    End Sub

    Private Function Lancer(scenario As String) As String
        Dim info As New ProcessStartInfo("mono", "--debug """ & Reflection.Assembly.GetExecutingAssembly().Location & """ --enfant " & scenario) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            Dim sortie = p.StandardOutput.ReadToEnd()
            Verifier(p.WaitForExit(120000), "processus " & scenario & " terminé")
            Return sortie.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("cumul=")).FirstOrDefault()
        End Using
    End Function

    ''' <summary>Dans le processus enfant, après l'ouverture de Form1.</summary>
    Sub Scenario(nom As String)
        Select Case nom
            Case "fermer"
                F.chkcumul.Checked = True
                F.chkprox.Checked = True
                F.Close()
            Case "quitter"
                F.chkprox.Checked = False
                F.QuitterToolStripMenuItem.PerformClick()
            Case "relire"
                Console.WriteLine("cumul=" & F.chkcumul.Checked & " proximite=" & (GetSetting("ZENBENO", "Options", "proximite") = "1"))
                Console.Out.Flush()
                Environment.Exit(0)
        End Select
    End Sub
End Module
