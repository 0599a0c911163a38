''' <summary>
''' Shows up to two scope images side by side in the main form's picture boxes and keeps the second
''' box 25 px to the right of the first whenever the first one's size changes. The path overloads
''' load a new Bitmap, show it, and only then dispose the bitmap previously loaded from a path. The
''' Bitmap overloads show the caller's image without keeping it in those disposal fields, and they
''' clear the box when given Nothing. Clearing restores a 200 by 180 placeholder size for the box.
''' </summary>
Public Class Class_OTDR_Scope_Tab
    Public ScopeImage As PictureBox
    Public ScopeImage2 As PictureBox
    Private PathImage As Image
    Private PathImage2 As Image

    Public Sub New()
        ScopeImage = frmMain.PictureBox_Scope
        ScopeImage2 = frmMain.PictureBox_Scope2
    End Sub

    Public Sub SetImage(ByVal Path As String)
        Dim OldImage As Image = PathImage
        PathImage = New Bitmap(Path)
        ScopeImage.Image = PathImage
        If OldImage IsNot Nothing Then OldImage.Dispose()
        ScopeImage.Size = ScopeImage.Image.Size
        ScopeImage2.Location = New Point(ScopeImage.Location.X + ScopeImage.Size.Width + 25, ScopeImage.Location.Y)
    End Sub

    Public Sub SetImage2(ByVal Path As String)
        Dim OldImage As Image = PathImage2
        PathImage2 = New Bitmap(Path)
        ScopeImage2.Image = PathImage2
        If OldImage IsNot Nothing Then OldImage.Dispose()
        ScopeImage2.Size = ScopeImage2.Image.Size
    End Sub

    Public Sub SetImage(ByRef Image As Bitmap)
        If Image Is Nothing Then
            ClearImage()
        Else
            ScopeImage.Image = Image
            ScopeImage.Size = ScopeImage.Image.Size
            ScopeImage2.Location = New Point(ScopeImage.Location.X + ScopeImage.Size.Width + 25, ScopeImage.Location.Y)
        End If
    End Sub

    Public Sub SetImage2(ByRef Image As Bitmap)
        If Image Is Nothing Then
            ClearImage2()
        Else
            ScopeImage2.Image = Image
            ScopeImage2.Size = ScopeImage2.Image.Size
        End If
    End Sub

    Public Sub ClearImage()
        ScopeImage.Image = Nothing
        ScopeImage.Size = New Size(200, 180)
        ScopeImage2.Location = New Point(ScopeImage.Location.X + ScopeImage.Size.Width + 25, ScopeImage.Location.Y)
    End Sub

    Public Sub ClearImage2()
        ScopeImage2.Image = Nothing
        ScopeImage2.Size = New Size(200, 180)
    End Sub
End Class
