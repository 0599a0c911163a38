' Defines the data types that the main form and its helpers share: print-state structures, named
' test standards built from optional limits, a numeric ListView sorter, a recursive file lister, a
' serial line reader, byte-pattern helpers, and a decoder for a binary LTS file. Class_LTS_File
' loads bytes from a path or an array and calls parse at once. parse uses HasBytePattern with
' ToByteArray_ASCII to find the text marker, then reads fixed-width fields after it, reversing
' their byte order with ReverseEndian. It fills four LTS_Measurement objects and sorts them
' through their CompareTo. TestStandardClass is a plain value holder whose = and <> operators
' compare every limit field by field.
Option Explicit On
Option Infer Off
Imports System.Text
Imports System.IO.Ports
Imports ZedGraph
Imports MyToolbox

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''Public Structures
    Public Structure FileListEntry
        ''' <summary>
        ''' Every field, including the date, range and pulse width, is held as a String, so any
        ''' numeric comparison or sort must parse it first.
        ''' </summary>
        Dim filepath As String
        Dim name As String
        Dim _date As String
        Dim range As String
        Dim wavelength As String
        Dim pulsewidth As String
        Dim pass As String
    End Structure
    ''' <summary>
    ''' Groups a trace, a list of strings, a drawing cursor, four fonts, integer layout measurements
    ''' and a nested set of flags. Because this is a structure, assigning it copies these fields,
    ''' but the List and Font references inside still point to the same objects.
    ''' </summary>
    Public Structure Struct_PrintVars
        Dim trace As OTDR_Trace_Class
        Dim traceCollection As List(Of String)
        Dim cursor As Point
        Dim printFont As Font
        Dim titleFont As Font
        Dim subtitleFont As Font
        Dim boldFont As Font
        Dim pageNumber As Integer
        Dim pageWidth As Integer
        Dim cellHeight As Integer
        Dim eventRowPosition As Integer
        Dim spaceBetweenSubtitleAndHorizontalRule As Integer
        Dim xCoordinateOfSchematicImage As Integer
        ''' <summary>
        ''' The nested Boolean flags start False when the structure is declared; reusing one
        ''' instance keeps whatever flags were set earlier.
        ''' </summary>
        Dim printed As Struct_PrintVars_Printed
    End Structure
    ''' <summary>
    ''' Follows the same pattern as Struct_PrintVars, with a single LTS file in place of a trace and
    ''' a smaller flag set.
    ''' </summary>
    Public Structure Struct_PrintVars_LTS
        Dim fileCollection As List(Of String)
        Dim file As LTS
        Dim cursor As Point
        Dim printFont As Font
        Dim titleFont As Font
        Dim subtitleFont As Font
        Dim boldFont As Font
        Dim pageNumber As Integer
        Dim pageWidth As Integer
        Dim cellHeight As Integer
        Dim spaceBetweenSubtitleAndHorizontalRule As Integer
        Dim printed As Struct_PrintVars_Printed_LTS
    End Structure
    Public Structure Struct_PrintVars_Printed
        Dim header As Boolean
        Dim scopeImages As Boolean
        Dim overview As Boolean
        Dim LTS As Boolean
        Dim eventTable As Boolean
        Dim linkEvent As Boolean
        Dim graph As Boolean
        Dim schematic As Boolean
    End Structure
    Public Structure Struct_PrintVars_Printed_LTS
        Dim header As Boolean
        Dim images As Boolean
        Dim LTS As Boolean
    End Structure

    ''Public Delegates
    Public Delegate Sub HideConnectionToolTip_Delegate()
    Public Delegate Sub UpdateConnectionToolTip_Delegate(Text As String, x As Integer, y As Integer)
    Public Delegate Sub UpdateConnectionToolTip_Delegate2(Text As String, x As Integer, y As Integer, Time As Integer)
    Public Delegate Sub UpdateScriptTextHighlight_Delegate(TextBoxToUpdate As Object, EndOfLineIndex As Integer, BeginningOfLineIndex As Integer)

    ''' <summary>
    ''' Each limit structure pairs a Value with an Enabled flag. SetAndEnable writes both in one
    ''' call, while assigning Value alone leaves Enabled as it was. The fifteen limit structures
    ''' have identical members but are distinct types, so a value of one cannot be assigned to a
    ''' field of another.
    ''' </summary>
    Public Structure Standard_LengthInKm
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_SpliceLoss
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_ConnectorLoss
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure

    ''' <summary>
    ''' Link-loss limits exist for six wavelength suffixes (850, 1300, 1310, 1490, 1550 and 1625),
    ''' and the attenuation limits below use the same six.
    ''' </summary>
    Public Structure Standard_LinkLossAt850
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_LinkLossAt1300
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_LinkLossAt1310
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_LinkLossAt1490
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_LinkLossAt1550
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_LinkLossAt1625
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_AttenuationAt850
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_AttenuationAt1300
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_AttenuationAt1310
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_AttenuationAt1490
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_AttenuationAt1550
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    Public Structure Standard_AttenuationAt1625
        Public Enabled As Boolean
        Public Value As Double
        Public Sub SetAndEnable(v As Double)
            Value = v
            Enabled = True
        End Sub
    End Structure
    ''' <summary>
    ''' A named set of optional limits. A limit whose Enabled is False still carries a Value, and
    ''' both parts take part in the equality operators below.
    ''' </summary>
    Public Class TestStandardClass
        Public Name As String
        Public maxLength As Standard_LengthInKm
        Public maxSpliceLoss As Standard_SpliceLoss
        Public maxConnectorLoss As Standard_ConnectorLoss
        Public maxLinkLossAt850 As Standard_LinkLossAt850
        Public maxLinkLossAt1300 As Standard_LinkLossAt1300
        Public maxLinkLossAt1310 As Standard_LinkLossAt1310
        Public maxLinkLossAt1490 As Standard_LinkLossAt1490
        Public maxLinkLossAt1550 As Standard_LinkLossAt1550
        Public maxLinkLossAt1625 As Standard_LinkLossAt1625
        Public maxAttenuationAt850 As Standard_AttenuationAt850
        Public maxAttenuationAt1300 As Standard_AttenuationAt1300
        Public maxAttenuationAt1310 As Standard_AttenuationAt1310
        Public maxAttenuationAt1490 As Standard_AttenuationAt1490
        Public maxAttenuationAt1550 As Standard_AttenuationAt1550
        Public maxAttenuationAt1625 As Standard_AttenuationAt1625

        ''' <summary>
        ''' Starts with an empty Name and every limit disabled with Value 0; these assignments match
        ''' the defaults a new structure field already has.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Name = ""
            maxLength.Value = 0
            maxLength.Enabled = False
            maxSpliceLoss.Value = 0
            maxSpliceLoss.Enabled = False
            maxConnectorLoss.Value = 0
            maxConnectorLoss.Enabled = False
            maxLinkLossAt850.Value = 0
            maxLinkLossAt850.Enabled = False
            maxLinkLossAt1300.Value = 0
            maxLinkLossAt1300.Enabled = False
            maxLinkLossAt1310.Value = 0
            maxLinkLossAt1310.Enabled = False
            maxLinkLossAt1490.Value = 0
            maxLinkLossAt1490.Enabled = False
            maxLinkLossAt1550.Value = 0
            maxLinkLossAt1550.Enabled = False
            maxLinkLossAt1625.Value = 0
            maxLinkLossAt1625.Enabled = False
            maxAttenuationAt850.Value = 0
            maxAttenuationAt850.Enabled = False
            maxAttenuationAt1300.Value = 0
            maxAttenuationAt1300.Enabled = False
            maxAttenuationAt1310.Value = 0
            maxAttenuationAt1310.Enabled = False
            maxAttenuationAt1490.Value = 0
            maxAttenuationAt1490.Enabled = False
            maxAttenuationAt1550.Value = 0
            maxAttenuationAt1550.Enabled = False
            maxAttenuationAt1625.Value = 0
            maxAttenuationAt1625.Enabled = False

        End Sub
        ''' <summary>
        ''' Copy constructor. Since each limit is a structure, copying Value and Enabled gives the
        ''' new object its own limits, so a later SetAndEnable on one object does not affect the
        ''' other. Passing Nothing throws at the first read of st.Name.
        ''' </summary>
        Public Sub New(st As TestStandardClass)
            MyBase.New()
            Name = st.Name
            maxLength.Value = st.maxLength.Value
            maxLength.Enabled = st.maxLength.Enabled
            maxSpliceLoss.Value = st.maxSpliceLoss.Value
            maxSpliceLoss.Enabled = st.maxSpliceLoss.Enabled
            maxConnectorLoss.Value = st.maxConnectorLoss.Value
            maxConnectorLoss.Enabled = st.maxConnectorLoss.Enabled
            maxLinkLossAt850.Value = st.maxLinkLossAt850.Value
            maxLinkLossAt850.Enabled = st.maxLinkLossAt850.Enabled
            maxLinkLossAt1300.Value = st.maxLinkLossAt1300.Value
            maxLinkLossAt1300.Enabled = st.maxLinkLossAt1300.Enabled
            maxLinkLossAt1310.Value = st.maxLinkLossAt1310.Value
            maxLinkLossAt1310.Enabled = st.maxLinkLossAt1310.Enabled
            maxLinkLossAt1490.Value = st.maxLinkLossAt1490.Value
            maxLinkLossAt1490.Enabled = st.maxLinkLossAt1490.Enabled
            maxLinkLossAt1550.Value = st.maxLinkLossAt1550.Value
            maxLinkLossAt1550.Enabled = st.maxLinkLossAt1550.Enabled
            maxLinkLossAt1625.Value = st.maxLinkLossAt1625.Value
            maxLinkLossAt1625.Enabled = st.maxLinkLossAt1625.Enabled
            maxAttenuationAt850.Value = st.maxAttenuationAt850.Value
            maxAttenuationAt850.Enabled = st.maxAttenuationAt850.Enabled
            maxAttenuationAt1300.Value = st.maxAttenuationAt1300.Value
            maxAttenuationAt1300.Enabled = st.maxAttenuationAt1300.Enabled
            maxAttenuationAt1310.Value = st.maxAttenuationAt1310.Value
            maxAttenuationAt1310.Enabled = st.maxAttenuationAt1310.Enabled
            maxAttenuationAt1490.Value = st.maxAttenuationAt1490.Value
            maxAttenuationAt1490.Enabled = st.maxAttenuationAt1490.Enabled
            maxAttenuationAt1550.Value = st.maxAttenuationAt1550.Value
            maxAttenuationAt1550.Enabled = st.maxAttenuationAt1550.Enabled
            maxAttenuationAt1625.Value = st.maxAttenuationAt1625.Value
            maxAttenuationAt1625.Enabled = st.maxAttenuationAt1625.Enabled
        End Sub
        ''' <summary>
        ''' Value equality. Two Nothing references are equal and one Nothing against an object is
        ''' not; otherwise Name and then each limit's Enabled and Value are compared in turn, and
        ''' the first difference returns False. Doubles are compared exactly, so 0.3 and 0.1 + 0.2
        ''' differ. Disabled limits still compare their Value, so two disabled limits holding 1 and
        ''' 2 make the standards unequal.
        ''' </summary>
        Public Shared Operator =(ByVal S1 As TestStandardClass, ByVal S2 As TestStandardClass) As Boolean
            If ((S1 Is Nothing) And (S2 Is Nothing)) Then
                Return True
            ElseIf (S1 Is Nothing) Then
                Return False
            ElseIf (S2 Is Nothing) Then
                Return False
            ElseIf S1.Name <> S2.Name Then
                Return False
            ElseIf S1.maxAttenuationAt850.Enabled <> S2.maxAttenuationAt850.Enabled Then
                Return False
            ElseIf S1.maxAttenuationAt850.Value <> S2.maxAttenuationAt850.Value Then
                Return False
            ElseIf S1.maxAttenuationAt1300.Enabled <> S2.maxAttenuationAt1300.Enabled Then
                Return False
            ElseIf S1.maxAttenuationAt1300.Value <> S2.maxAttenuationAt1300.Value Then
                Return False
            ElseIf S1.maxAttenuationAt1310.Enabled <> S2.maxAttenuationAt1310.Enabled Then
                Return False
            ElseIf S1.maxAttenuationAt1310.Value <> S2.maxAttenuationAt1310.Value Then
                Return False
            ElseIf S1.maxAttenuationAt1490.Enabled <> S2.maxAttenuationAt1490.Enabled Then
                Return False
            ElseIf S1.maxAttenuationAt1490.Value <> S2.maxAttenuationAt1490.Value Then
                Return False
            ElseIf S1.maxAttenuationAt1550.Enabled <> S2.maxAttenuationAt1550.Enabled Then
                Return False
            ElseIf S1.maxAttenuationAt1550.Value <> S2.maxAttenuationAt1550.Value Then
                Return False
            ElseIf S1.maxAttenuationAt1625.Enabled <> S2.maxAttenuationAt1625.Enabled Then
                Return False
            ElseIf S1.maxAttenuationAt1625.Value <> S2.maxAttenuationAt1625.Value Then
                Return False
            ElseIf S1.maxLinkLossAt850.Enabled <> S2.maxLinkLossAt850.Enabled Then
                Return False
            ElseIf S1.maxLinkLossAt850.Value <> S2.maxLinkLossAt850.Value Then
                Return False
            ElseIf S1.maxLinkLossAt1300.Enabled <> S2.maxLinkLossAt1300.Enabled Then
                Return False
            ElseIf S1.maxLinkLossAt1300.Value <> S2.maxLinkLossAt1300.Value Then
                Return False
            ElseIf S1.maxLinkLossAt1310.Enabled <> S2.maxLinkLossAt1310.Enabled Then
                Return False
            ElseIf S1.maxLinkLossAt1310.Value <> S2.maxLinkLossAt1310.Value Then
                Return False
            ElseIf S1.maxLinkLossAt1490.Enabled <> S2.maxLinkLossAt1490.Enabled Then
                Return False
            ElseIf S1.maxLinkLossAt1490.Value <> S2.maxLinkLossAt1490.Value Then
                Return False
            ElseIf S1.maxLinkLossAt1550.Enabled <> S2.maxLinkLossAt1550.Enabled Then
                Return False
            ElseIf S1.maxLinkLossAt1550.Value <> S2.maxLinkLossAt1550.Value Then
                Return False
            ElseIf S1.maxLinkLossAt1625.Enabled <> S2.maxLinkLossAt1625.Enabled Then
                Return False
            ElseIf S1.maxLinkLossAt1625.Value <> S2.maxLinkLossAt1625.Value Then
                Return False
            ElseIf S1.maxLength.Enabled <> S2.maxLength.Enabled Then
                Return False
            ElseIf S1.maxLength.Value <> S2.maxLength.Value Then
                Return False
            ElseIf S1.maxSpliceLoss.Enabled <> S2.maxSpliceLoss.Enabled Then
                Return False
            ElseIf S1.maxSpliceLoss.Value <> S2.maxSpliceLoss.Value Then
                Return False
            ElseIf S1.maxConnectorLoss.Enabled <> S2.maxConnectorLoss.Enabled Then
                Return False
            ElseIf S1.maxConnectorLoss.Value <> S2.maxConnectorLoss.Value Then
                Return False
            End If
            ' Reached only when every compared field matched.
            Return True
        End Operator
        ''' <summary>
        ''' Mirrors the = operator check for check and returns the opposite answer. A field added to
        ''' the class must be added to both operators and both constructors to keep them consistent.
        ''' </summary>
        Public Shared Operator <>(ByVal S1 As TestStandardClass, ByVal S2 As TestStandardClass) As Boolean
            If ((S1 Is Nothing) And (S2 Is Nothing)) Then
                Return False
            ElseIf (S1 Is Nothing) Then
                Return True
            ElseIf (S2 Is Nothing) Then
                Return True
            ElseIf S1.Name <> S2.Name Then
                Return True
            ElseIf S1.maxAttenuationAt850.Enabled <> S2.maxAttenuationAt850.Enabled Then
                Return True
            ElseIf S1.maxAttenuationAt850.Value <> S2.maxAttenuationAt850.Value Then
                Return True
            ElseIf S1.maxAttenuationAt1300.Enabled <> S2.maxAttenuationAt1300.Enabled Then
                Return True
            ElseIf S1.maxAttenuationAt1300.Value <> S2.maxAttenuationAt1300.Value Then
                Return True
            ElseIf S1.maxAttenuationAt1310.Enabled <> S2.maxAttenuationAt1310.Enabled Then
                Return True
            ElseIf S1.maxAttenuationAt1310.Value <> S2.maxAttenuationAt1310.Value Then
                Return True
            ElseIf S1.maxAttenuationAt1490.Enabled <> S2.maxAttenuationAt1490.Enabled Then
                Return True
            ElseIf S1.maxAttenuationAt1490.Value <> S2.maxAttenuationAt1490.Value Then
                Return True
            ElseIf S1.maxAttenuationAt1550.Enabled <> S2.maxAttenuationAt1550.Enabled Then
                Return True
            ElseIf S1.maxAttenuationAt1550.Value <> S2.maxAttenuationAt1550.Value Then
                Return True
            ElseIf S1.maxAttenuationAt1625.Enabled <> S2.maxAttenuationAt1625.Enabled Then
                Return True
            ElseIf S1.maxAttenuationAt1625.Value <> S2.maxAttenuationAt1625.Value Then
                Return True
            ElseIf S1.maxLinkLossAt850.Enabled <> S2.maxLinkLossAt850.Enabled Then
                Return True
            ElseIf S1.maxLinkLossAt850.Value <> S2.maxLinkLossAt850.Value Then
                Return True
            ElseIf S1.maxLinkLossAt1300.Enabled <> S2.maxLinkLossAt1300.Enabled Then
                Return True
            ElseIf S1.maxLinkLossAt1300.Value <> S2.maxLinkLossAt1300.Value Then
                Return True
            ElseIf S1.maxLinkLossAt1310.Enabled <> S2.maxLinkLossAt1310.Enabled Then
                Return True
            ElseIf S1.maxLinkLossAt1310.Value <> S2.maxLinkLossAt1310.Value Then
                Return True
            ElseIf S1.maxLinkLossAt1490.Enabled <> S2.maxLinkLossAt1490.Enabled Then
                Return True
            ElseIf S1.maxLinkLossAt1490.Value <> S2.maxLinkLossAt1490.Value Then
                Return True
            ElseIf S1.maxLinkLossAt1550.Enabled <> S2.maxLinkLossAt1550.Enabled Then
                Return True
            ElseIf S1.maxLinkLossAt1550.Value <> S2.maxLinkLossAt1550.Value Then
                Return True
            ElseIf S1.maxLinkLossAt1625.Enabled <> S2.maxLinkLossAt1625.Enabled Then
                Return True
            ElseIf S1.maxLinkLossAt1625.Value <> S2.maxLinkLossAt1625.Value Then
                Return True
            ElseIf S1.maxLength.Enabled <> S2.maxLength.Enabled Then
                Return True
            ElseIf S1.maxLength.Value <> S2.maxLength.Value Then
                Return True
            ElseIf S1.maxSpliceLoss.Enabled <> S2.maxSpliceLoss.Enabled Then
                Return True
            ElseIf S1.maxSpliceLoss.Value <> S2.maxSpliceLoss.Value Then
                Return True
            ElseIf S1.maxConnectorLoss.Enabled <> S2.maxConnectorLoss.Enabled Then
                Return True
            ElseIf S1.maxConnectorLoss.Value <> S2.maxConnectorLoss.Value Then
                Return True
            End If
            Return False
        End Operator
    End Class

    ''Public Classes
    Partial Public Class ListViewItemComparer_Numeric
        Implements System.Collections.IComparer
        ''' <summary>
        ''' Sorts by the leading integer of the subitem at index column. The text is split on spaces
        ''' and only the first token is converted, so "12 km" compares as 12. For "5 m" against "12
        ''' m" the raw result is -1, which becomes 1 when order is Ascending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim returnVal As Integer = 0
            Dim compareX As ListViewItem = DirectCast(x, ListViewItem)
            Dim compareY As ListViewItem = DirectCast(y, ListViewItem)
            ' An item with a single subitem has no data column. If x is such an item the pair
            ' counts as equal; if only y is, x sorts after it. These early returns skip the order
            ' flip below.
            If compareX.SubItems.Count = 1 Then Return 0
            If compareY.SubItems.Count = 1 Then Return 1
            Dim strX As String = compareX.SubItems(column).Text
            Dim strY As String = compareY.SubItems(column).Text
            Dim tempArrX() As String = strX.Split(New Char() {" "c})
            Dim tempArrY() As String = strY.Split(New Char() {" "c})
            Dim blahx As Integer
            Dim blahy As Integer
            ' CInt converts through Double with round-half-to-even, so "2.5" and "2" both give 2
            ' and compare equal. If either first token is not numeric, CInt throws and the pair
            ' counts as equal.
            Try
                blahx = CInt(tempArrX(0))
                blahy = CInt(tempArrY(0))
                If blahx < blahy Then
                    returnVal = (-1)
                ElseIf blahx > blahy Then
                    returnVal = (1)
                Else
                    returnVal = (0)
                End If
            Catch ex As Exception
                returnVal = (0)
            End Try

            ' Negating the result when order is Ascending makes the larger number come first under
            ' that setting.
            If order = SortOrder.Ascending Then returnVal = returnVal * (-1)
            Return returnVal
        End Function
    End Class
    Public Class FileHelper
        ''' <summary>
        ''' Walks the tree with an explicit stack instead of recursion, so deep trees do not grow
        ''' the call stack. A directory's own files are added before any of its subdirectories are
        ''' visited. Subdirectories come off the stack in the reverse of the order GetDirectories
        ''' listed them.
        ''' </summary>
        Public Shared Function GetFilesRecursive(initial As String) As List(Of String)
            ' This list stores the results.
            Dim result As New List(Of String)
            ' This stack stores the directories to process.
            Dim stack As New Stack(Of String)
            ' Add the initial directory
            stack.Push(initial)
            ' Continue processing for each stacked directory
            Do While (stack.Count > 0)
                ' Get top directory string
                Dim dir As String = stack.Pop
                ' A directory that cannot be read is skipped without notice. If GetFiles succeeds
                ' but GetDirectories throws, that directory's files stay in the result but its
                ' subtree is not visited. A missing initial path gives an empty list.
                Try
                    ' Add all immediate file paths
                    result.AddRange(IO.Directory.GetFiles(dir, "*.*"))
                    ' Loop through all subdirectories and add them to the stack.
                    Dim directoryName As String
                    For Each directoryName In IO.Directory.GetDirectories(dir)
                        stack.Push(directoryName)
                    Next
                Catch ex As Exception
                    ' Do Nothing
                End Try
            Loop
            ' Return the list
            Return result
        End Function
    End Class
End Class

Public Class MySerialPort
    Private SerialFailed As Boolean = False
    ''' <summary>
    ''' Reads one line from the port and returns Object. A closed port yields an empty string, while
    ''' a timeout, an I/O error or any other exception yields Nothing, so callers can tell the two
    ''' cases apart. ReadLine blocks until the port's NewLine text arrives or ReadTimeout passes.
    ''' </summary>
    Public Shared Function RecieveLine(ByRef port As SerialPort)
        If port.IsOpen = False Then Return ""
        Dim returnStr
        Try
            returnStr = port.ReadLine
        Catch ex1 As TimeoutException
            Return Nothing
        Catch ex2 As IO.IOException
            Return Nothing
        Catch ex3 As Exception
            Return Nothing
        End Try
        Return returnStr
    End Function
End Class

Public Module MyTest
    ' Test module for array matching
    ''' <summary>
    ''' True when pattern occurs in data, with index set to the offset of its first match; False
    ''' leaves index as it was.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function HasBytePattern(ByVal data As Byte(), ByVal pattern As Byte(), ByRef index As UInt32) As Boolean
        ' The loop stops at data.Length - pattern.Length, so i + j never passes the end of data.
        ' If pattern is longer than data the range is empty and False is returned. For example,
        ' data {1,2,3,2,3} with pattern {2,3} fails at i = 0, matches at i = 1 and sets index to
        ' 1. An empty pattern matches at offset 0.
        For i As Integer = 0 To data.Length - pattern.Length
            Dim j As Integer = 0
            ' AndAlso stops data(i + j) from being read once j reaches pattern.Length.
            Do While j < pattern.Length AndAlso data(i + j) = pattern(j)
                j += 1
            Loop
            If j = pattern.Length Then
                index = i
                Return True
            End If
        Next
        Return False
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function ToByteArray_ASCII(ByVal s As String) As Byte()
        ' The ASCII encoder writes one byte per character and replaces characters outside ASCII
        ' with '?', so for the marker text the byte count equals its length.
        Return Encoding.ASCII.GetBytes(s)
    End Function
End Module

''' <summary>
''' One decoded reading. Absolute and reference are the file's integers divided by 100, relative is
''' their difference, and relativeFlag comes from a single byte.
''' </summary>
Public Class LTS_Measurement
    Implements System.IComparable(Of LTS_Measurement)
    Public wavelength As UInt16
    Public absolute As Double
    Public reference As Double
    Public relative As Double
    Public relativeFlag As Boolean
    Public Sub New()
        wavelength = 0
        absolute = 0.0
        reference = 0.0
        relative = 0.0
        relativeFlag = False
    End Sub
    ''' <summary>
    ''' Orders by ascending wavelength, but places a zero wavelength after every nonzero one, and an
    ''' instance sorts before Nothing. For example, wavelengths 1550, 0, 1310, 0 sort to 1310, 1550,
    ''' 0, 0.
    ''' </summary>
    Public Function CompareTo(other As LTS_Measurement) As Integer Implements IComparable(Of LTS_Measurement).CompareTo
        If other Is Nothing Then Return -1
        ' Nothing is less than something
        If Me.wavelength = 0 Then
            Return 1
        ElseIf other.wavelength = 0 Then
            Return -1
        End If
        ' Compare the wavelength of this instance to other's wavelength
        Return wavelength.CompareTo(other.wavelength)
    End Function
End Class
''' <summary>
''' The numeric fields start at zero and parse leaves them there; only vbDateTime receives a value,
''' the clock time at construction or parse.
''' </summary>
Public Class LTS_Time
    ' Fields
    Public hours As UInt16
    Public minutes As UInt16
    Public month As UInt16
    Public date_ As UInt16
    Public year As UInt16
    Public vbDateTime As DateTime

    ' Methods
    Sub New()
        hours = 0
        minutes = 0
        month = 0
        date_ = 0
        year = 0
        vbDateTime = Now
    End Sub
End Class
''' <summary>
''' Holds the raw bytes of one file and the values decoded from them. The constructors that take
''' data or a path call parse at once but do not keep its Boolean result. parseError holds the
''' header message when the marker is absent.
''' </summary>
Public Class Class_LTS_File
    Public filePath As String
    Public raw As Byte()
    Public version As UInt32
    Public measurements As LTS_Measurement()
    Public time As LTS_Time
    Public valid As Boolean
    Public parseError As String

    ''' <summary>
    ''' Always allocates four measurements, so parse can fill indices 0 to 3 without creating
    ''' objects; raw starts as an empty array rather than Nothing.
    ''' </summary>
    Public Sub New()
        measurements = New LTS_Measurement(3) {}
        version = 0
        measurements(0) = New LTS_Measurement
        measurements(1) = New LTS_Measurement
        measurements(2) = New LTS_Measurement
        measurements(3) = New LTS_Measurement
        time = New LTS_Time
        raw = {}
        valid = False
    End Sub
    ''' <summary>
    ''' Copies the caller's bytes into a new array, so later changes to data do not reach raw; ByRef
    ''' does not alter this, since data is never reassigned.
    ''' </summary>
    Public Sub New(ByRef data As Byte())
        Me.New
        filePath = ""
        Array.Resize(raw, data.Length)
        Array.Copy(data, raw, data.Length)
        parse()
    End Sub
    ''' <summary>
    ''' Errors from ReadAllBytes propagate out of the constructor before parse runs.
    ''' </summary>
    Public Sub New(ByVal path As String)
        Me.New
        filePath = path
        raw = IO.File.ReadAllBytes(path)
        parse()
    End Sub

    ''' <summary>
    ''' Decodes the block that follows the marker. It skips 11 bytes from the marker's start, then
    ''' reads a 4-byte version and four 7-byte records, each holding wavelength (2 bytes), absolute
    ''' (2), reference (2) and flag (1). A complete block therefore needs 43 bytes from the marker
    ''' onward. If the data is shorter, BitConverter throws and the exception leaves parse with the
    ''' measurements partly filled.
    ''' </summary>
    Public Function parse() As Boolean
        Dim index As UInt32 = 0
        parseError = ""
        ' Look for the file header
        If (Not raw.HasBytePattern("7000_A_LTS".ToByteArray_ASCII, index)) Then
            parseError = My.Resources.str_Header_not_found
            Return False
        End If
        ' Skips the ten marker bytes plus the one byte that follows them.
        index += "7000_A_LTS".Length + 1
        ' Read version
        version = ReverseEndian(BitConverter.ToUInt32(raw, index))
        index += 4
        ' Read measurements X4
        For i As Integer = 0 To 3
            ' For each measurement
            ' Read wavelength
            measurements(i).wavelength = ReverseEndian(BitConverter.ToUInt16(raw, index))
            index += 2
            ' Read absolute
            Dim ab As Short = ReverseEndian(BitConverter.ToInt16(raw, index))
            index += 2
            ' Read reference
            Dim re As Short = ReverseEndian(BitConverter.ToInt16(raw, index))
            index += 2
            ' Read relative flag
            measurements(i).relativeFlag = BitConverter.ToBoolean(raw, index)
            index += 1
            ' Calculate absolute, reference, relative
            measurements(i).absolute = Math.Round(ab / 100.0F, 2)
            measurements(i).reference = Math.Round(re / 100.0F, 2)
            ' -327.68 is the lowest Int16 divided by 100. A reference equal to it is replaced by
            ' 0, so that measurement's relative equals its absolute.
            If (measurements(i).reference = -327.68) Then
                measurements(i).reference = 0
            End If
            ' Relative is rounded again because subtracting two rounded Doubles can leave trailing
            ' digits.
            measurements(i).relative = measurements(i).absolute - measurements(i).reference
            measurements(i).relative = Math.Round(measurements(i).relative, 2)
        Next
        ' Read time
        time.vbDateTime = Now
        ' After sorting, an index into measurements no longer matches the record's position in the
        ' file, and zero-wavelength records sit at the end.
        sortMeasurements()
        Return True
    End Function
    Public Sub sortMeasurements()
        ' Array.Sort uses LTS_Measurement.CompareTo through IComparable(Of T).
        Array.Sort(measurements)
    End Sub

#Region "Reverse Endian"
    ''' <summary>
    ''' Each overload takes the value's bytes in machine order, reverses them and rebuilds the same
    ''' type; for example, a UInt16 of 0x1234 becomes 0x3412. In the Short overload the old low byte
    ''' becomes the sign byte, so 128 turns into -32768.
    ''' </summary>
    Public Function ReverseEndian(ByVal i As Short) As Short
        Dim in_array() As Byte = BitConverter.GetBytes(i) : Array.Reverse(in_array) : Return BitConverter.ToInt16(in_array, 0)
    End Function
    Public Function ReverseEndian(ByVal i As UInt16) As UInt16
        Dim in_array() As Byte = BitConverter.GetBytes(i) : Array.Reverse(in_array) : Return BitConverter.ToUInt16(in_array, 0)
    End Function
    Public Function ReverseEndian(ByVal i As UInt32) As UInt32
        Dim in_array() As Byte = BitConverter.GetBytes(i) : Array.Reverse(in_array) : Return BitConverter.ToUInt32(in_array, 0)
    End Function

#End Region
End Class
