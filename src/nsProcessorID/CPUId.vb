Imports System.Management

Namespace nsProcessorID
''' <summary>
''' Reads the processor's identifier through WMI and, if that query throws, uses the operating
''' system's serial number from GetWindowsSerial instead. Both loops keep the value from the last
''' object returned.
''' </summary>
Public Class CPUId
    ''' <summary>
    ''' Returns the win32 processor id, or the windows serial number if it cannot be read
    ''' </summary>
    Public Shared Function GetProcessorId() As String
        Dim strProcessorId As String
        Dim info As ManagementObject
        Try
            ' Stays empty if no processor object is returned, and an empty result does not trigger
            ' the fallback.
            strProcessorId = ""
            Dim selectQuery = New SelectQuery("Win32_processor")
            Dim search = New ManagementObjectSearcher(selectQuery)
            For Each info In search.Get()
                ' A null property value makes ToString throw, which sends control to the fallback.
                strProcessorId = info("processorId").ToString()
            Next

            Return strProcessorId

        Catch ex As Exception
            Return GetWindowsSerial()
        End Try


    End Function
    ''' <summary>
    ''' Returns the win32 windows serial number
    ''' </summary>

    Public Shared Function GetWindowsSerial() As String
        Dim strWindowsSerial As String
        Dim selectQuery = New SelectQuery("Win32_OperatingSystem")
        Dim search = New ManagementObjectSearcher(selectQuery)
        Dim info As ManagementObject

        strWindowsSerial = ""
        ' No Try here, so WMI errors reach the caller.
        For Each info In search.Get()
            strWindowsSerial = info("SerialNumber").ToString()
        Next
        Return strWindowsSerial

    End Function

End Class
End Namespace
