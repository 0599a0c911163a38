Public Class MyToolbox
    'This is my personal library in which I collect reusable code which 
    'I won't use in the project itself. Most of our projects require a lot 
    'of utility functions anyways, and in this way this project works 
    'as a utility library of its own.
    Public Class MyBitmap
        Public Class Convert
            Public Class FromBitmap
                ''' <summary>
                ''' Converts a C.S.D.Bitmap to a byte array
                ''' </summary>
                ''' <param name="bmp">A C.S.D.Bitmap object as the input type which needs to be converted</param>
                ''' <returns>A byte array as the output</returns>
                ''' <remarks>This function cannot handle exceptions so use a try/catch field to intercept them</remarks>
                Public Shared Function ToByteArray(ByRef bmp As Drawing.Bitmap) As Byte()

                    Dim ms As IO.MemoryStream = New IO.MemoryStream()

                    ' RawFormat keeps the encoding the bitmap was loaded with, so the bytes match
                    ' the source format. A bitmap built in memory has no encoder for its
                    ' RawFormat, and Save throws for it.
                    bmp.Save(ms, bmp.RawFormat)

                    Return ms.ToArray()

                End Function
            End Class

            Public Class FromFilePath
                ''' <summary>
                ''' Converts a file path to a byte array
                ''' </summary>
                ''' <param name="path">The path to the image file</param>
                ''' <returns>A byte array if the file can be loaded</returns>
                Public Shared Function ToByteArray(ByVal path As String) As Byte()
                    ' Throws when the file is missing or is not a readable image. Nothing here
                    ' catches that, so the caller must.
                    Using Bmp As New Drawing.Bitmap(path)
                    Dim MemoStore As New IO.MemoryStream
                    ' An empty array is never returned, because any failure throws before this
                    ' value is replaced.
                    Dim Output As Byte() = {}

                    Bmp.Save(MemoStore, Bmp.RawFormat)
                    ' ToArray copies the whole stream, whatever its current position.
                    Output = MemoStore.ToArray()

                    Return Output
                    End Using
                End Function
            End Class

        End Class
    End Class
End Class

Public Module MyBitmapExtensions
    ''' <summary>
    ''' Lets a bitmap be written as bmp.ToByteArray(); see MyToolbox.MyBitmap.Convert.FromBitmap.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToByteArray(ByVal bmp As Drawing.Bitmap) As Byte()
        Return MyToolbox.MyBitmap.Convert.FromBitmap.ToByteArray(bmp)
    End Function
End Module
