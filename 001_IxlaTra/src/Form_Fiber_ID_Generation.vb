Imports System.IO

Public Class Form_Fiber_ID_Generation
    Public initialVal As Integer = 1
    Public increment As Integer = 1
    ''' <summary>
    ''' Filled in Load from the item Names of the main file list, and each is used as a file path.
    ''' </summary>
    Public traces As List(Of String)

    ' =======================================================================================================================
    ' FORM LOAD
    ' =======================================================================================================================
    Private Sub Form_Fiber_ID_Generation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Create a list of the traces being changed
        traces = New List(Of String)

        ' Load the Example DataGridView
        DataGridView_Example.Rows.Clear()
        ' Make sure you can't sort any values in the DataGridView
        For Each col As DataGridViewColumn In DataGridView_Example.Columns
            ' Header clicks must not reorder rows, since IDs are handed out in the row order set
            ' by the timestamp sort.
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Make sure nothing is selected
        DataGridView_Example.ClearSelection()

        ' Go through the listed traces
        For Each t As ListViewItem In frmMain.ListView_FileList.Items
            ' Add it to the list of files
            traces.Add(t.Name)
        Next

        ' Load the fiber ID datagridview with the example values
        populateExample()
    End Sub

    ' =======================================================================================================================
    ' POPULATE THE FORM EXAMPLE VALUES BASED ON THE SELECTED TRACES
    ' =======================================================================================================================
    Private Sub populateExample()
        ' Go through the list of traces in the current operation
        For Each f In traces
            ' If the file doesn't exist
            If Not IO.File.Exists(f) Then Continue For

            ' Load the trace data into memory
            Dim trace As New OTDR_Trace_Class(f)
            ' A missing or unloadable file gets no row, and the remaining files are still listed,
            ' sorted and given IDs.
            If Not trace.Load() = True Then Continue For

            ' Add a row to the data grid
            Dim rowId As Integer = DataGridView_Example.Rows.Add

            ' Cells are looked up by column Name, so renaming a column in the designer breaks
            ' these lookups.
            DataGridView_Example.Rows(rowId).Cells("Column_Name").Value = Path.GetFileName(f)
            ' The timestamp is stored as text, so the sort below orders rows by this string.
            DataGridView_Example.Rows(rowId).Cells("Column_Date").Value = trace.TimeStamp.ToString()
        Next

        ' Sort the traces by the Date column
        DataGridView_Example.Sort(DataGridView_Example.Columns("Column_Date"), System.ComponentModel.ListSortDirection.Ascending)

        ' Generate the Fiber and Cable IDs based on the input values
        generateIDs()
    End Sub

    ' =======================================================================================================================
    ' GENERATE THE FIBER AND CABLE IDs BASED ON THE SELECTED VALUES
    ' =======================================================================================================================
    Private Sub generateIDs()
        ' The designer sets no Minimum, Maximum or DecimalPlaces, so each value is a whole number
        ' from 0 to 100.
        Dim fiberInitial As Decimal = NumericUpDown_FiberInitialValue.Value
        Dim fiberIncrement As Decimal = NumericUpDown_FiberIncrement.Value
        Dim cableInitial As Decimal = NumericUpDown_CableInitialValue.Value
        Dim cableIncrement As Decimal = NumericUpDown_CaleIncrement.Value
        Dim fibersPerCable As Decimal = NumericUpDown_FibersPerCable.Value

        ' Populate the fiber example IDs
        Dim fID As Integer = Convert.ToInt32(fiberInitial)
        Dim cID As Integer = Convert.ToInt32(cableInitial)
        ' Counts fibers placed on the current cable and returns to 0 when the cable ID advances.
        Dim fiberCount As Integer = 0

        ' Go through all rows of the example grid
        For Each row As DataGridViewRow In DataGridView_Example.Rows
            ' Check if the user wants to skip fibers
            If CheckBox_SkipFibers.Checked Then
                ' Set the fiber and cable id values
                row.Cells("Column_FID").Value = fID
                row.Cells("Column_CID").Value = cID

                ' Increment the fiber count that we are on
                fiberCount += 1

                ' Set the new fiber id
                fID = Convert.ToInt32(fID + fiberIncrement)

                ' Skip fibers from the increment specified
                Dim skips As Integer = Convert.ToInt32(fiberIncrement - 1)

                ' Count up how many fibers we should skip
                For i = 0 To skips
                    ' Increment the fiber count that we are on
                    If i > 0 Then fiberCount += 1

                    ' If this is the last fiber in this cable, increment to the next cable ID
                    If fiberCount >= fibersPerCable Then
                        ' Reached only inside the skip loop, so each row advances fiberCount by
                        ' fiberIncrement and the cable changes once the count reaches
                        ' fibersPerCable. Example: start 1, increment 2, 6 per cable gives fibers
                        ' 1, 3, 5 on cable 1, then fiber 1 on cable 2. With increment 0 the loop
                        ' never runs, so neither the fiber nor the cable ID changes.
                        fiberCount = 0
                        fID = Convert.ToInt32(fiberInitial)
                        cID = Convert.ToInt32(cID + cableIncrement)
                        Exit For
                    End If
                Next
            Else
                ' Set the fiber and cable id values
                row.Cells("Column_FID").Value = fID
                row.Cells("Column_CID").Value = cID

                ' Increment the fiber count that we are on
                fiberCount += 1

                ' Set the new fiber id
                fID = Convert.ToInt32(fID + fiberIncrement)

                ' If this is the last fiber in this cable, increment to the next cable ID
                If fiberCount >= fibersPerCable Then
                    ' Here the cable changes once fiberCount reaches fibersPerCable. Example:
                    ' start 1, increment 1, 4 per cable gives fibers 1 to 4 on cable 1, then fiber
                    ' 1 on cable 2. With 0 per cable every row starts a new cable at the initial
                    ' fiber ID.
                    fiberCount = 0
                    fID = Convert.ToInt32(fiberInitial)
                    cID = Convert.ToInt32(cID + cableIncrement)
                End If
            End If
        Next
    End Sub

    ' =======================================================================================================================
    'CLOSE THE FORM WITHOUT SAVING
    ' =======================================================================================================================
    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

    Private Sub DataGridView_Example_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView_Example.SelectionChanged
        ' Make sure nothing is selected
        DataGridView_Example.ClearSelection()
    End Sub

    ''' <summary>
    ''' Every setting change recomputes all IDs from the first row in the current row order.
    ''' </summary>
    Private Sub NumericUpDown_FiberInitialValue_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_FiberInitialValue.ValueChanged
        generateIDs()
    End Sub

    Private Sub NumericUpDown_FiberIncrement_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_FiberIncrement.ValueChanged
        generateIDs()
    End Sub

    Private Sub NumericUpDown_CableInitialValue_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_CableInitialValue.ValueChanged
        generateIDs()
    End Sub

    Private Sub NumericUpDown_CaleIncrement_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_CaleIncrement.ValueChanged
        generateIDs()
    End Sub

    Private Sub NumericUpDown_FibersPerCable_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_FibersPerCable.ValueChanged
        generateIDs()
    End Sub

    Private Sub CheckBox_SkipFibers_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_SkipFibers.CheckedChanged
        generateIDs()
    End Sub
End Class
