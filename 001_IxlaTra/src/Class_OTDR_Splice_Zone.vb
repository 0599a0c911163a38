' Represents the stretch of trace around a cursor used for splice loss. Two end-point markers hold
' offsets from the cursor's index, and a thick black curve on the cursor's graph shows either the
' raw trace points in that stretch or, in "LSA" loss mode, a fitted line. Visibility follows the
' loss-mode setting and the cursor's Active flag.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZedGraph

Public Class Class_OTDR_Splice_Zone

    Public EndPoints(2) As Class_OTDR_Splice_Zone_End_Point_Marker
    Public MyCurve As CurveItem
    Public MyCursor As Class_OTDR_Cursor

    Public Sub New(ByRef p As Class_OTDR_Cursor)
        MyCursor = p
        EndPoints(0) = New Class_OTDR_Splice_Zone_End_Point_Marker(Me)
        EndPoints(1) = New Class_OTDR_Splice_Zone_End_Point_Marker(Me)


        ' The curve starts empty and unlabelled; Refresh supplies its points.
        MyCurve = MyCursor.MyGraph.GraphPane.AddCurve("",
            New ZedGraph.PointPairList, Color.Black, SymbolType.Default)
        DirectCast(MyCurve, ZedGraph.LineItem).Line.Width = 3.0F

    End Sub
    Public Sub Hide()
        MyCurve.IsVisible = False
        EndPoints(0).SetVisible(False)
        EndPoints(1).SetVisible(False)
    End Sub
    Public Sub Show()
        If MyCursor.Active Then
            MyCurve.IsVisible = True
            EndPoints(0).SetVisible(True)
            EndPoints(1).SetVisible(True)
        End If
    End Sub
    Public Sub Refresh(ByRef Graph As Class_OTDR_Graph)

        Dim PrimaryTraceCurve As CurveItem = frmMain.OTDR.Graph.PrimaryTraceCurve

        ' dim list
        Dim NewFilterArray As ZedGraph.PointPairList
        NewFilterArray = New ZedGraph.PointPairList

        ' collect the trace points between both end points of the splice zone
        Dim CursorAddress As Integer
        ' Example: cursor index 100 with offsets -5 and 5 gives Index 0 to 10 and addresses 95 to
        ' 105, eleven points; addresses outside the curve are skipped, so the list can be shorter.
        For Index As Integer = 0 To EndPoints(1).CursorOffset - EndPoints(0).CursorOffset
            CursorAddress = CInt(EndPoints(0).CursorOffset + Index + MyCursor.Index)
            If CursorAddress < 0 Then Continue For
            If CursorAddress > PrimaryTraceCurve.NPts - 1 Then Continue For
            NewFilterArray.Add(PrimaryTraceCurve.Points(CursorAddress).X, PrimaryTraceCurve.Points(CursorAddress).Y)
        Next

        ' different calculation procedures dependent on mode
        If My.Settings.LossMode = "LSA" Then
            Dim PointX As Integer
            Dim PointStart As Double
            Dim PointEnd As Double
            ' A negative left offset fits the left side, with PointX as its point count and the X
            ' range running from the left end to the cursor; otherwise the right side is fitted
            ' from the cursor to the right end. An out-of-range end falls back to X 0 on the left,
            ' or to the trace's last X on the right.
            If EndPoints(0).CursorOffset < 0 Then
                PointX = Math.Abs(EndPoints(0).CursorOffset)
                Try
                    PointStart = PrimaryTraceCurve.Points(CInt(MyCursor.Index + EndPoints(0).CursorOffset)).X
                Catch ex As Exception
                    PointStart = 0
                End Try
                PointEnd = PrimaryTraceCurve.Points(CInt(MyCursor.Index)).X
            Else
                PointX = EndPoints(1).CursorOffset
                PointStart = PrimaryTraceCurve.Points(CInt(MyCursor.Index)).X
                Try
                    PointEnd = PrimaryTraceCurve.Points(CInt(MyCursor.Index + EndPoints(1).CursorOffset)).X
                Catch ex As Exception
                    PointEnd = PrimaryTraceCurve.Points(PrimaryTraceCurve.NPts - 1).X
                End Try
            End If
            ' ZedGraph's LinearRegression returns a new list describing the line fitted to the
            ' collected points, and that list replaces them before display.
            NewFilterArray = NewFilterArray.LinearRegression(NewFilterArray, PointX, PointStart, PointEnd)
            Me.Show()
        ElseIf My.Settings.LossMode = "Splice" Then
            Me.Show()
        Else
            ' Any other loss mode hides the curve and the markers, although the points are still
            ' assigned below.
            Me.Hide()
        End If

        MyCurve.Points = NewFilterArray

    End Sub

End Class
