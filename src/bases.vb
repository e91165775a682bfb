Imports System.Data.OleDb
Imports System.Threading
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class bases
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field stays Nothing until InitializeComponent assigns a control, and
    ''' assigning a new control to the field moves any Handles-bound event handlers onto that new
    ''' control.
    ''' </summary>
    Friend WithEvents lblcompteur As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents imgmailing As PictureBox
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Label8 As Label
    Friend WithEvents list1 As ListBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents btn_csv_to_access As Button
    Friend WithEvents ContactGrid As DataGridView
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FichierToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QuitterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents GoogleMapsToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents btnpagespro As Button
    Friend WithEvents Panel5 As Panel
    Friend WithEvents btnarreter As Button
    Friend WithEvents btn_export2 As Button
    Friend WithEvents btn_tout As Button
    Friend WithEvents btn_rien As Button
    Friend WithEvents cmbchamps As ComboBox
    Friend WithEvents Panel6 As Panel
    Friend WithEvents btn_cocher As Button
    Friend WithEvents btn_decocher As Button
    Friend WithEvents btn_supprdecoches As Button
    Friend WithEvents Txtcontenu As TextBox
    Friend WithEvents cmbchoice As ComboBox
    Friend WithEvents btn2access As Button
    Friend WithEvents emailsuppl As Button
    Friend WithEvents Panel8 As Panel
    Friend WithEvents chknuls2 As CheckBox
    Friend WithEvents Btndoubl2 As Button
    Friend WithEvents Radionomadr2 As RadioButton
    Friend WithEvents Radiomail2 As RadioButton
    Friend WithEvents Radiofax2 As RadioButton
    Friend WithEvents Radiotel2 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Numdelay As NumericUpDown
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents btnimport2 As Button
    Friend WithEvents btn_supprcoches As Button
    Friend WithEvents btnmarket As Button
    Friend WithEvents boutsuppr As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents AideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExporterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label3 As Label
    Friend WithEvents Radiosite As RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents WB111 As WebBrowser

    ''' <summary>
    ''' Keys use the default ordinal, case-sensitive string comparison, so calling Add with an
    ''' existing key throws, while setting the indexer overwrites the stored count.
    ''' </summary>
    Dim list As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' The value -1 lies outside every valid column index, so it marks that no sort column has been
    ''' chosen yet.
    ''' </summary>
    Private sortColumn As Integer = -1
    Dim envoi As Boolean
    Dim arret As Boolean
    Dim adrurl As String
    Dim domain As String
    Dim page As String
    Dim email As String

    ''' <summary>
    ''' Declared without a type or initializer, so it is an Object field that starts as Nothing.
    ''' </summary>
    Dim debut
    Dim repere As Integer

    Dim Triencours As Boolean

    Dim nombre_enr As Integer
    Dim numligne As Integer

    Dim fin_butinage As Boolean

    ''' <summary>
    ''' InitializeComponent must run first, because the control fields are unset before it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the components
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose call, not during finalization,
            ' and only if the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Forwarding the same flag lets the Form base class release its handle and child
            ' controls on the same path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
