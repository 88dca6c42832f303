' Stand-in for the WMI classes (System.Management) that the licence core's GetHash calls; Mono's
' own throw NotImplementedException. It answers Win32_Processor (ProcessorId) and
' Win32_PhysicalMedia (Tag, SerialNumber) from this machine's /proc/cpuinfo and /sys/block.
Imports System.IO

Namespace Global.System.Management

    Friend Class ManagementClass
        Implements IDisposable
        Private ReadOnly _path As String

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Select Case _path
                Case "Win32_Processor"
                    Return New ManagementObjectCollection({Processor()})
                Case "Win32_PhysicalMedia"
                    Return New ManagementObjectCollection(PhysicalMedia())
                Case Else
                    ' An unknown class name throws ArgumentException in this stub, while
                    ' System.Management throws ManagementException.
                    Throw New ArgumentException("Not found: " & _path)
            End Select
        End Function

        ''' <summary>ProcessorId: the vendor with the family, model and stepping in hex.</summary>
        Private Shared Function Processor() As ManagementObject
            Dim info As New Dictionary(Of String, String)
            For Each line As String In File.ReadAllLines("/proc/cpuinfo")
                Dim colon As Integer = line.IndexOf(":"c)
                If colon < 0 Then Exit For
                Dim key As String = line.Substring(0, colon).Trim
                If Not info.ContainsKey(key) Then info(key) = line.Substring(colon + 1).Trim
            Next
            Dim value As Func(Of String, Integer) = Function(key) If(info.ContainsKey(key), CInt(Val(info(key))), 0)
            Dim id As String = String.Format("{0}{1:X2}{2:X2}{3:X2}", If(info.ContainsKey("vendor_id"), info("vendor_id"), String.Empty),
                                             value("cpu family"), value("model"), value("stepping"))
            Return New ManagementObject(New Dictionary(Of String, Object) From {{"ProcessorId", id}})
        End Function

        ''' <summary>One entry per disk, numbered as PHYSICALDRIVE0, 1, ... in /sys/block order.</summary>
        Private Shared Function PhysicalMedia() As ManagementObject()
            Dim disks As New List(Of ManagementObject)
            For Each disk As String In Directory.GetDirectories("/sys/block").OrderBy(Function(d) d)
                Dim name As String = Path.GetFileName(disk)
                If name.StartsWith("loop") OrElse name.StartsWith("ram") OrElse name.StartsWith("zram") Then Continue For
                Dim properties As New Dictionary(Of String, Object) From {{"Tag", "\\.\PHYSICALDRIVE" & disks.Count}}
                For Each serial As String In {Path.Combine(disk, "serial"), Path.Combine(disk, "device", "serial")}
                    If File.Exists(serial) AndAlso File.ReadAllText(serial).Trim.Length > 0 Then
                        properties("SerialNumber") = File.ReadAllText(serial).Trim
                        Exit For
                    End If
                Next
                disks.Add(New ManagementObject(properties))
            Next
            Return disks.ToArray
        End Function

        ''' <summary>
        ''' Does nothing in this stub; the real ManagementClass releases its underlying WMI object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class ManagementObjectCollection
        Implements IEnumerable, IDisposable
        Private ReadOnly _objects As ManagementObject()

        Public Sub New(ByVal objects As ManagementObject())
            _objects = objects
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _objects.GetEnumerator
        End Function

        ''' <summary>
        ''' Does nothing in this stub; the real collection releases its WMI enumerator.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class ManagementObject
        Public ReadOnly Property Properties As PropertyDataCollection

        Public Sub New(ByVal values As Dictionary(Of String, Object))
            Properties = New PropertyDataCollection(values)
        End Sub

        ''' <summary>The property's value, or Nothing when the object has no such property.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                ' A missing property gives Nothing in this stub, unlike System.Management, which
                ' throws ManagementException.
                Return Properties(name)?.Value
            End Get
        End Property
    End Class

    Friend Class PropertyDataCollection
        Private ReadOnly _values As Dictionary(Of String, Object)

        Public Sub New(ByVal values As Dictionary(Of String, Object))
            _values = values
        End Sub

        ''' <summary>Nothing when the object has no such property.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As PropertyData
            Get
                ' Returns Nothing for an unknown name, where the real PropertyDataCollection
                ' throws ManagementException.
                If Not _values.ContainsKey(name) Then Return Nothing
                Return New PropertyData(_values(name))
            End Get
        End Property
    End Class

    Friend Class PropertyData
        Public ReadOnly Property Value As Object

        Public Sub New(ByVal value As Object)
            Me.Value = value
        End Sub
    End Class

End Namespace
