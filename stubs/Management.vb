''' Stands in for System.Management (WMI), whose classes throw under Mono: the query
''' "Select * from Win32_Printer" and Win32_Printer.SetDefaultPrinter, the only WMI the program uses.
''' The printers are the ones System.Drawing.Printing knows on this machine (CUPS under Mono), and
''' SetDefaultPrinter makes one the user's CUPS default with lpoptions -d.
Namespace Global.System.Management

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly mQuery As String

        Public Sub New(ByVal queryString As String)
            mQuery = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            If Not mQuery.Trim().EndsWith("from Win32_Printer", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException(mQuery)
            End If
            Dim printers As New List(Of ManagementObject)
            For Each name As String In Global.System.Drawing.Printing.PrinterSettings.InstalledPrinters
                printers.Add(New ManagementObject(name))
            Next
            Return New ManagementObjectCollection(printers)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Inherits Global.System.Collections.ObjectModel.ReadOnlyCollection(Of ManagementObject)

        Friend Sub New(ByVal items As List(Of ManagementObject))
            MyBase.New(items)
        End Sub
    End Class

    Public Class ManagementBaseObject
        Friend ReadOnly mProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return mProperties(propertyName)
            End Get
        End Property
    End Class

    ''' <summary>One Win32_Printer: its Name.</summary>
    Public Class ManagementObject
        Inherits ManagementBaseObject

        Friend Sub New(ByVal name As String)
            mProperties("Name") = name
        End Sub

        ''' <summary>SetDefaultPrinter only; returnValue 0 on success, as WMI answers.</summary>
        Public Function InvokeMethod(ByVal methodName As String, ByVal inParameters As ManagementBaseObject, ByVal options As Object) As ManagementBaseObject
            If Not String.Equals(methodName, "SetDefaultPrinter", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException(methodName)
            End If
            Dim result As New ManagementBaseObject()
            Try
                Dim psi As New ProcessStartInfo("lpoptions", "-d """ & CStr(Me("Name")) & """") With {
                    .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
                Using p As Process = Process.Start(psi)
                    p.StandardOutput.ReadToEnd()
                    p.StandardError.ReadToEnd()
                    p.WaitForExit()
                    result.mProperties("returnValue") = CUInt(p.ExitCode)
                End Using
            Catch ex As ComponentModel.Win32Exception
                ' No CUPS client on this machine: answered as WMI's failure code.
                result.mProperties("returnValue") = CUInt(ex.NativeErrorCode)
            End Try
            Return result
        End Function
    End Class

End Namespace
