' Stand-in de WMI (System.Management) pour faire tourner ZENBENO sous Mono : seuls les membres
' qu'appelle nsProcessorID.CPUId, qui répondent Win32_Processor.ProcessorId et
' Win32_OperatingSystem.SerialNumber à partir des identifiants de cette machine
' (/proc/cpuinfo et /etc/machine-id).
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO

Namespace System.Management

    Public Class SelectQuery
        Public ReadOnly Property ClassName As String

        Public Sub New(ByVal className As String)
            Me.ClassName = className
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly proprietes As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal nom As String, ByVal valeur As Object)
            proprietes(nom) = valeur
        End Sub

        ''' <summary>Valeur de la propriété, Nothing quand cette machine ne la connaît pas.</summary>
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                ' WMI throws a ManagementException for a property the object lacks; this stub
                ' returns Nothing instead.
                Dim valeur As Object = Nothing
                proprietes.TryGetValue(propertyName, valeur)
                Return valeur
            End Get
        End Property
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly objets As New List(Of ManagementObject)

        Friend Sub New(ByVal objets As IEnumerable(Of ManagementObject))
            Me.objets.AddRange(objets)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return objets.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return objets.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly requete As SelectQuery

        Public Sub New(ByVal query As SelectQuery)
            requete = query
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            ' WMI answers any class with one object per processor and all its properties; here
            ' only these two classes work, each as one object holding one property.
            Select Case requete.ClassName.ToLowerInvariant()
                Case "win32_processor"
                    Return New ManagementObjectCollection({New ManagementObject("ProcessorId", ProcessorId())})
                Case "win32_operatingsystem"
                    Return New ManagementObjectCollection({New ManagementObject("SerialNumber", File.ReadAllText("/etc/machine-id").Trim())})
                Case Else
                    Throw New ManagementException("Classe WMI non prise en charge : " & requete.ClassName)
            End Select
        End Function

        ''' <summary>
        ''' Signature du processeur comme CPUID la donne (famille, modèle, révision), en hexadécimal
        ''' précédé des drapeaux ; Nothing quand /proc/cpuinfo ne la décrit pas.
        ''' </summary>
        Private Shared Function ProcessorId() As String
            Dim champs As New Dictionary(Of String, String)
            For Each ligne As String In File.ReadLines("/proc/cpuinfo")
                Dim pos As Integer = ligne.IndexOf(":"c)
                If pos < 0 Then Exit For
                Dim cle As String = ligne.Substring(0, pos).Trim()
                If Not champs.ContainsKey(cle) Then champs(cle) = ligne.Substring(pos + 1).Trim()
            Next
            If Not champs.ContainsKey("cpu family") OrElse Not champs.ContainsKey("model") OrElse Not champs.ContainsKey("stepping") Then Return Nothing
            Dim famille As Integer = CInt(champs("cpu family")), modele As Integer = CInt(champs("model"))
            Dim signature As Integer = CInt(champs("stepping")) Or ((modele And &HF) << 4) Or (Math.Min(famille, 15) << 8) Or ((modele >> 4) << 16) Or (Math.Max(famille - 15, 0) << 20)
            Dim drapeaux As Long = 0
            If champs.ContainsKey("flags") Then
                ' WMI puts the CPUID feature bits before the signature; here those eight hex
                ' digits are a hash of the flags text instead.
                For Each c As Char In champs("flags")
                    drapeaux = (drapeaux * 31 + AscW(c)) And &HFFFFFFFFL
                Next
            End If
            Return drapeaux.ToString("X8") & signature.ToString("X8")
        End Function
    End Class

    Public Class ManagementException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
