''' <summary>The helpers the revision manager calls through Utils, which this part did not hold.</summary>
Module Utils

    ''' <summary>The image's bytes in its own format; Nothing when it cannot be saved.</summary>
    Public Function ConvertImageToByteArray(ByVal imageToConvert As Image) As Byte()
        Try
            Using ms As New IO.MemoryStream()
                imageToConvert.Save(ms, imageToConvert.RawFormat)
                Return ms.ToArray()
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
