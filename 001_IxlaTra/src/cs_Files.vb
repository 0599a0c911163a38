' Plain data types for measurements, trace files, event and link entries, report headers and
' scripts, plus a large byte buffer for serial data. Most classes hold only public fields.
' TraceFile adds resetting, copying and equality by file path. MySerialPortWrapper adds wrapping
' writes, reads, shifting removal and byte-pattern search over one fixed array.
Imports System.IO
Imports ZedGraph
Public Class OldLTSFileMeasurement
    Public Valid As Boolean
    Public Wavelength As Integer
    Public Measurement As Double
    Public dBm As Boolean
    Public Positive As Boolean
    Public AutoTest As Boolean
    Public OverRange As Boolean
End Class

Public Class OldLTSFile
    ''' <summary>
    ''' Declares three slots, indices 0 to 2, and each stays Nothing until a caller assigns an
    ''' OldLTSFileMeasurement to it.
    ''' </summary>
    Public Measurement(2) As OldLTSFileMeasurement
End Class

Public Class OTDR_Link_Class
    Public ORL As Double
    Public Loss As Double
    Public Att As Double
    Public Length As Double
    Public DistanceInKilometers As Double

    Public ORLPass As Boolean
    Public LossPass As Boolean
    Public LengthPass As Boolean
    Public AttPass As Boolean

End Class

Public Class EventTableEntry
    Public Distance As Double
    Public SpliceLoss As Double
    Public TwoPointLoss As Double
    Public DbPerKmLoss As Double
    Public EventType As String
    Public Label_Pass As String
    Public Label_Distance As String
    Public Label_Splice As String
    Public Label_TwoPoint As String
    Public Label_DbPerKm As String
    Public Label_Type As String

    Public Pass As Boolean
    Public Pass_Splice As Boolean
    Public Pass_DbPerKm As Boolean
    Public Pass_TwoPoint As Boolean
    Public Pass_ORL As Boolean
    Public Index As Integer

End Class

Public Class TraceFile
    Public FilePath As String
    Public FileString As String

    Public IOR As String
    Public Range As String
    Public ScanMode As String
    Public dBPerKmSpace As String
    Public PulseWidth As String
    Public Wavelength As String
    Public dBOffset As String
    Public BackScatter As String
    Public CurrentAverage As String
    Public AverageMode As String
    Public DateTime As String
    Public TimeStamp As Date
    Public Resolution As String
    Public TraceData As PointPairList ' the points from ZeroOffset on, as LoadTraceFile reads them

    Public Node As TreeNode
    Public ScopeImageStream As MemoryStream
    ''' <summary>
    ''' Both are VB Collection objects, which are 1-based. New creates them and Clear never replaces
    ''' them. CopyFrom casts their items to EventTableEntry.
    ''' </summary>
    Public EventTable As Collection
    Public LinkTable As Collection

    Public ASeries As Boolean
    Public ZeroOffset As Integer

    Public UserOffset As Double ' User adjustable
    Public LossThresh As UShort
    Public ReflThresh As UShort
    Public EOFThresh As UShort
    Public ORLThresh As UShort
    Public LinkThresh As UShort
    Public ORLThreshValid As Boolean
    Public LinkThreshValid As Boolean

    ''' <summary>
    ''' Strings go back to Nothing and the value-type fields go to 0 or False. FileString,
    ''' TimeStamp, TraceData, UserOffset, ScopeImageStream and both tables keep their current
    ''' contents.
    ''' </summary>
    Public Sub Clear()
        Me.FilePath = Nothing
        Me.IOR = Nothing
        Me.Range = Nothing
        Me.ScanMode = Nothing
        Me.dBPerKmSpace = Nothing
        Me.PulseWidth = Nothing
        Me.Wavelength = Nothing
        Me.dBOffset = Nothing
        Me.BackScatter = Nothing
        Me.CurrentAverage = Nothing
        Me.AverageMode = Nothing
        Me.DateTime = Nothing
        Me.Node = Nothing
        Me.ASeries = Nothing
        Me.ZeroOffset = Nothing
        Me.LossThresh = Nothing
        Me.ReflThresh = Nothing
        Me.EOFThresh = Nothing
        Me.ORLThresh = Nothing
        Me.LinkThresh = Nothing
        Me.ORLThreshValid = Nothing
        Me.LinkThreshValid = Nothing

    End Sub

    ''' <summary>
    ''' Clear runs first, then the stream and both collections are created, so every instance starts
    ''' with empty, non-Nothing tables.
    ''' </summary>
    Public Sub New()
        Me.Clear()
        Me.ScopeImageStream = New MemoryStream
        Me.EventTable = New Collection
        Me.LinkTable = New Collection
    End Sub

    ''' <summary>
    ''' Equality depends only on FilePath, so two traces with the same path are equal whatever their
    ''' data. Two Nothing references are equal, and one Nothing against an object is not. VB string
    ''' = treats Nothing like "", so a path of Nothing equals a path of "".
    ''' </summary>
    Public Shared Operator =(ByVal Trace1 As TraceFile, ByVal Trace2 As TraceFile) As Boolean
        If Trace1 Is Nothing And Trace2 Is Nothing Then
            Return True
        ElseIf Trace1 Is Nothing And Trace2 IsNot Nothing Then
            Return False
        ElseIf Trace1 IsNot Nothing And Trace2 Is Nothing Then
            Return False
        ElseIf Trace1.FilePath Is Nothing And Trace2.FilePath Is Nothing Then
            Return True
        ElseIf Trace1.FilePath = Trace2.FilePath Then
            Return True
        Else
            Return False
        End If
    End Operator

    ''' <summary>
    ''' Defined as the negation of =, so both operators always agree.
    ''' </summary>
    Public Shared Operator <>(ByVal Trace1 As TraceFile, ByVal Trace2 As TraceFile) As Boolean
        Return Not (Trace1 = Trace2)
    End Operator

    ''' <summary>
    ''' From must not be Nothing. The header, offset and threshold fields are copied, and Node ends
    ''' up referring to the same tree node. FileString, TimeStamp, TraceData, UserOffset and
    ''' ScopeImageStream are not copied.
    ''' </summary>
    Public Sub CopyFrom(ByVal From As TraceFile)
        Me.FilePath = From.FilePath

        Me.IOR = From.IOR
        Me.Range = From.Range
        Me.ScanMode = From.ScanMode
        Me.dBPerKmSpace = From.dBPerKmSpace
        Me.PulseWidth = From.PulseWidth
        Me.Wavelength = From.Wavelength
        Me.dBOffset = From.dBOffset
        Me.BackScatter = From.BackScatter
        Me.CurrentAverage = From.CurrentAverage
        Me.AverageMode = From.AverageMode
        Me.DateTime = From.DateTime
        Me.Node = From.Node

        Me.ASeries = From.ASeries
        Me.ZeroOffset = From.ZeroOffset
        Me.LossThresh = From.LossThresh
        Me.ReflThresh = From.ReflThresh
        Me.EOFThresh = From.EOFThresh
        Me.ORLThresh = From.ORLThresh
        Me.LinkThresh = From.LinkThresh
        Me.ORLThreshValid = From.ORLThreshValid
        Me.LinkThreshValid = From.LinkThreshValid

        ' Clearing first makes the tables replace the old entries rather than append to them. The
        ' entries are added by reference, so both traces share the same EventTableEntry objects.
        Me.EventTable.Clear()
        For Each EventTableEntry As EventTableEntry In From.EventTable
            Me.EventTable.Add(EventTableEntry)
        Next

        Me.LinkTable.Clear()
        ' Items in LinkTable are also cast to EventTableEntry, so any other item type there throws
        ' InvalidCastException.
        For Each EventTableEntry As EventTableEntry In From.LinkTable
            Me.LinkTable.Add(EventTableEntry)
        Next
    End Sub


End Class

Public Class NXGNTrace8k
    ''' <summary>
    ''' Data holds 4064 values (0 to 4063), and InternalName holds 15 chars (0 to 14).
    ''' </summary>
    Public Data(4064 - 1) As Double
    Public InternalName(14) As Char
    Public PulseWidth As Byte
    Public Range As Byte
    Public IOR As UInt16
    Public CurrentAverage As UInt16
    Public Averages As UInt16
    Public ZeroOffset As UInt16
    Public Laser As UInt16
    Public Hour As Byte
    Public Minute As Byte
    Public Month As Byte
    Public Day As Byte
    Public Year As Byte
    Public TimeStamp As Date

End Class

<Serializable()> Public Class HeaderClass
    Public Description As String
    Public Company As String
    Public TestDate As String
    Public Customer As String
    Public Serial As String
    Public Model As String
    Public OperatorName As String
    Public CableID As String
    Public FiberID As String
    Public FiberType As String
    Public CableType As String
    Public LocationFrom As String
    Public LocationTo As String
    Public Notes As String

    ''' <summary>
    ''' Every field, Customer included, is set to an empty string.
    ''' </summary>
    Public Sub ClearAll()
        Description = ""
        Company = ""
        TestDate = ""
        Customer = ""
        Serial = ""
        Model = ""
        OperatorName = ""
        CableID = ""
        FiberID = ""
        FiberType = ""
        CableType = ""
        LocationFrom = ""
        LocationTo = ""
        Notes = ""
    End Sub

    Public Sub New()
        Me.ClearAll()
    End Sub

    ''' <summary>
    ''' original must not be Nothing. Each string field is copied by reference.
    ''' </summary>
    Public Sub New(ByVal original As HeaderClass)
        Description = original.Description
        Company = original.Company
        TestDate = original.TestDate
        Customer = original.Customer
        Serial = original.Serial
        Model = original.Model
        OperatorName = original.OperatorName
        CableID = original.CableID
        FiberID = original.FiberID
        FiberType = original.FiberType
        CableType = original.CableType
        LocationFrom = original.LocationFrom
        LocationTo = original.LocationTo
        Notes = original.Notes

    End Sub


End Class

Public Class Script
    Public ScriptText As String
    Public Sub1Text As String
    Public Sub2Text As String
    Public Sub3Text As String
    Public RunScript() As Object

End Class

Public Class MySerialPortWrapper
    ''' <summary>
    ''' The upper bound 10000000 gives 10,000,001 bytes, and every instance allocates this array.
    ''' </summary>
    Public Buffer(10000000) As Byte
    Public WriteIndex As Integer

    Public Sub New()
        Array.Clear(Me.Buffer, 0, Me.Buffer.Length)
        Me.WriteIndex = 0
    End Sub

    ''' <summary>
    ''' When WriteIndex reaches Length it goes back to 0, so later bytes overwrite the start without
    ''' notice.
    ''' </summary>
    Public Sub Add(ByVal value As Byte)
        Me.Buffer(WriteIndex) = value
        Me.WriteIndex += 1
        If Me.WriteIndex >= Me.Buffer.Length Then Me.WriteIndex = 0 Else
    End Sub
    ''' <summary>
    ''' On reaching the wrap point WriteIndex goes back to 0 and the remaining bytes in values are
    ''' written at the start.
    ''' </summary>
    Public Sub Add(ByVal values() As Byte)
        For i As Integer = 0 To values.Length - 1
            Me.Buffer(WriteIndex) = values(i)
            Me.WriteIndex += 1
            If Me.WriteIndex >= Me.Buffer.Length Then
                Me.WriteIndex = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' The index is not checked against WriteIndex, so the result may be an unwritten zero or an
    ''' old byte. An index at or beyond Length throws.
    ''' </summary>
    Public Function Read(ByVal index As UInteger) As Byte
        Return Me.Buffer(index)
    End Function
    ''' <summary>
    ''' The result always has count elements. Positions that would lie past the buffer end stay 0
    ''' instead of wrapping. For example, with index = Length - 2 and count = 5, the result is two
    ''' buffer bytes followed by three zeros.
    ''' </summary>
    Public Function Read(ByVal index As UInteger, ByVal count As UInteger) As Byte()
        Dim returnArray(count - 1) As Byte
        For i As Integer = 0 To returnArray.Length - 1
            If index + i > Me.Buffer.Length - 1 Then Exit For
            returnArray(i) = Me.Buffer(index + i)
        Next i
        Return returnArray
    End Function
    ''' <summary>
    ''' Shifts every byte after index one place left across the whole buffer, not just up to
    ''' WriteIndex. For example, with a Length of 10 and an index of 3, temp_array gets bytes 4 to 9
    ''' (6 bytes) and writes them to 3 to 8. Byte 9 keeps its old value. WriteIndex then drops by
    ''' one, but not below 0.
    ''' </summary>
    Public Sub Remove(ByVal index As UInteger)
        Dim temp_array(Me.Buffer.Length - index - 2) As Byte
        Array.ConstrainedCopy(Me.Buffer, index + 1, temp_array, 0, temp_array.Length)
        temp_array.CopyTo(Me.Buffer, index)
        Me.WriteIndex -= 1
        If Me.WriteIndex < 0 Then Me.WriteIndex = 0
    End Sub
    ''' <summary>
    ''' Removes the inclusive range startIndex..endIndex. With start 2 and end 4, count is 3, so
    ''' temp_array holds the Length - 5 bytes from position 5 onward and writes them from position
    ''' 2. WriteIndex drops by count, with a floor of 0.
    ''' </summary>
    Public Sub Remove(ByVal startIndex As UInteger, ByVal endIndex As UInteger)
        Dim count = endIndex - startIndex + 1    'index is zero based
        Dim temp_array(Me.Buffer.Length - startIndex - count - 1) As Byte
        Array.ConstrainedCopy(Me.Buffer, endIndex + 1, temp_array, 0, temp_array.Length)
        temp_array.CopyTo(Me.Buffer, startIndex)
        Me.WriteIndex -= count
        If Me.WriteIndex < 0 Then Me.WriteIndex = 0
    End Sub

    Public Sub Clear()
        Array.Clear(Me.Buffer, 0, Me.Buffer.Length)
        Me.WriteIndex = 0
    End Sub

    ''' <summary>
    ''' Tries each start position from 0 through WriteIndex inclusive and returns the first one
    ''' where every byte matches, or -1. A match may run past WriteIndex into unwritten or old
    ''' bytes. An empty search array matches at 0 at once. For example, with bytes A B C and
    ''' WriteIndex 3, searching for B C returns 1.
    ''' </summary>
    Public Function IndexOf(ByVal SearchString() As Byte) As Integer
        Dim FoundMatch As Boolean = True
        For i As Integer = 0 To Me.WriteIndex          'these work with byte arrays
            FoundMatch = True
            For m As Integer = 0 To SearchString.Length - 1
                ' Stops a comparison that would read beyond the last buffer element and counts it
                ' as no match.
                If i + m > Me.Buffer.Length - 1 Then
                    FoundMatch = False
                    Exit For
                End If
                If Me.Buffer(i + m) = SearchString(m) Then
                Else
                    FoundMatch = False
                    Exit For
                End If
            Next
            If FoundMatch Then
                Return i
            End If

        Next
        Return -1 'did not find the search string
    End Function
    ''' <summary>
    ''' Same scan as the byte version, but each character's AscW code is compared with a byte, so a
    ''' character above 255 can never match.
    ''' </summary>
    Public Function IndexOf(ByVal SearchString As String) As Integer
        Dim FoundMatch As Boolean = True
        For i As Integer = 0 To Me.WriteIndex          'these work with strings
            FoundMatch = True
            For m As Integer = 0 To SearchString.Length - 1
                If i + m > Me.Buffer.Length - 1 Then
                    FoundMatch = False
                    Exit For
                End If
                If Me.Buffer(i + m) = AscW(SearchString(m)) Then
                Else
                    FoundMatch = False
                    Exit For
                End If
            Next
            If FoundMatch Then
                Return i
            End If
        Next
        Return -1 'did not find the search string
    End Function

    Public Function GetWriteIndex() As Integer
        Return Me.WriteIndex
    End Function
End Class


Public Class HeaderInfo
    Public JobNumber As String
    Public Company As String
    Public Customer As String
    Public JobID As String
    Public TestDate As String
    Public ModelNumber As String
    Public SerialNumber As String
    Public CableID As String
    Public FiberID As String
    Public OperatorName As String
    Public FiberType As String
    Public CableType As String
    Public LocationFrom As String
    Public LocationTo As String
    Public Notes As String


    ''' <summary>
    ''' Every field becomes "" rather than Nothing, and New calls this, so no field starts as
    ''' Nothing.
    ''' </summary>
    Public Sub Clear()
        Me.JobNumber = ""
        Me.Company = ""
        Me.Customer = ""
        Me.JobID = ""
        Me.TestDate = ""
        Me.ModelNumber = ""
        Me.SerialNumber = ""
        Me.CableID = ""
        Me.FiberID = ""
        Me.OperatorName = ""
        Me.FiberType = ""
        Me.CableType = ""
        Me.LocationFrom = ""
        Me.LocationTo = ""
        Me.Notes = ""
    End Sub
    Public Sub New()
        Me.Clear()
    End Sub

End Class
