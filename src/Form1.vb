Imports System.IO, System.Text.RegularExpressions, System.Net, System.Web
Imports MySql.Data.MySqlClient
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System, System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both strings start empty rather than Nothing, so string operations on them are valid before
    ''' anything assigns them.
    ''' </summary>
    Dim lapage As String = "", filtre As String = ""
    Dim pagespan1 As Integer, spanencours As Integer, pagestotales As Integer, pagencours As Integer
    Dim dico As New Dictionary(Of String, Integer)
    Dim lecompte As Integer
    Dim loaded As Boolean
    Dim rotation As Integer
    ''' <summary>
    ''' Starts at -1, which is below the first ListView column index of 0, so it cannot equal any
    ''' real column before one is assigned.
    ''' </summary>
    Dim sortColumn As Integer = -1
    ''' <summary>
    ''' razvar sets suiv, btvalider, bttrouver, rubcomplete and demarrage back to False, so this
    ''' group returns to a known state on every reset.
    ''' </summary>
    Dim suiv, btvalider, bttrouver, demarrage, rubcomplete As Boolean
    Dim deptencours As Integer
    Dim deptencourstxt As String
    ''' <summary>
    ''' Capture count. razvar sets it to 0 at the same moment that tbcompte shows "0", so the number
    ''' and its display start each run in step.
    ''' </summary>
    Dim nbcapt As Integer
    Dim pasresultat As Boolean
    Dim mail As String
    Dim arret As Boolean
    Dim lacat() As String
    Dim trouveok As Boolean
    Dim resetlist As Boolean
    Dim current_chk_rub As Integer
    ''' <summary>
    ''' Declared with upper bound 0, so the array starts with exactly one element at index 0 instead
    ''' of being Nothing.
    ''' </summary>
    Dim tabrub(0) As String
    Dim nouveau As Boolean
    ''' <summary>
    ''' Starts empty rather than Nothing, so string work on it is valid before anything assigns it.
    ''' </summary>
    Dim SqlString As String = ""
    Dim versionlog As String = ""
    Dim pause As Boolean
    Dim rubs() As String

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SupprimerCaptureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents boutsuppr_dern As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblticket As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents tempo As System.Windows.Forms.Label
    Friend WithEvents EffacerCookiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystèmeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConseilsDutilisationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnconseils As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.RichTextBox
    Friend WithEvents ConseilsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkprox As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents lblencours As System.Windows.Forms.Label
    Friend WithEvents lbl_avert As System.Windows.Forms.Label
    Friend WithEvents WB4 As System.Windows.Forms.WebBrowser
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents chkemails As CheckBox
    Friend WithEvents Label10 As Label
    Friend WithEvents NumDelai As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents chkcumul As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtcp As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As Label

    ''' <summary>
    ''' InitializeComponent creates the WithEvents controls above, which stay Nothing until it runs,
    ''' so it must come before any member touches a control, razvar included.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state between searches. It empties the search fields,
    ''' clears the run flags, sends the browser back to the start page for the current target,
    ''' resets the capture count and re-enables the location lists. The category list is kept when
    ''' AppState.mode_rub is on.
    ''' </summary>
    Sub razvar()
        txtrub.Text = ""
        NameTextBox.Text = ""
        txtcp.Text = ""
        StreetTextBox.Text = ""
        ' The same four flags are cleared in one statement so that none of them survives a reset
        ' while the others are cleared.
        suiv = False : btvalider = False : bttrouver = False : rubcomplete = False
        pasresultat = False
        arret = False
        demarrage = False
        ' This call comes after every flag above has been cleared, so any use it makes of those
        ' flags sees the reset values and not values left from the previous run.
        updatevar()
        ' Sets the button's label back to "décocher tout", whatever label the previous run left on
        ' it.
        RubricButton.Text = "décocher tout"

        ' Only "PJ" and "PB" are handled. For any other AppPaths.cible value no navigation is
        ' started and the browser stays on its current page.
        Select Case AppPaths.cible
            Case "PJ"
                Browser.Navigate("https://www.pagesjaunes.fr")
            Case "PB"
                ' The second target uses a sub-path of the same site, so the two modes differ only
                ' in their starting page.
                Browser.Navigate("https://www.pagesjaunes.fr/pagesblanches")
        End Select

        ' The Select has no Case Else, so this call runs even when no navigation was started
        ' above.
        Call Delaycompleted(Browser, 5)

        btnrech.Text = "TROUVER"
        ' In category mode the list keeps its items and header, so the chosen categories are still
        ' there after a reset. Otherwise the list is emptied and its first column is relabelled
        ' "rubriques".
        If Not AppState.mode_rub Then
            sousrublist.Items.Clear()
            sousrublist.Columns(0).Text = "rubriques"
        End If
        ' The counter and the text box are set together. Resetting only one of them would leave
        ' the display out of step with the real count.
        nbcapt = 0 : tbcompte.Text = "0"
        ' Turns the department and region lists back on, so they can be picked from again after a
        ' reset.
        lvdept.Enabled = True
        lvreg.Enabled = True
    End Sub

End Class
