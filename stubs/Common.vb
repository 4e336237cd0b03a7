' Stand-in for the shared parts (com.sap.bi.et.common), an outside assembly that can't be had: the
' shared small images (blank placeholders) and GUIDs.

Namespace com.sap.bi.et.common

    Public NotInheritable Class BExSharedImageList
        Private Shared pSmallImageList As ImageList

        ''' <summary>
        ''' 32 blank 16x16 images.
        ''' </summary>
        Public Shared ReadOnly Property SmallImageList() As ImageList
            Get
                If pSmallImageList Is Nothing Then
                    pSmallImageList = New ImageList
                    pSmallImageList.ImageSize = New Size(16, 16)
                    For lIdx As Integer = 0 To 31
                        pSmallImageList.Images.Add(New Bitmap(16, 16))
                    Next
                End If
                Return pSmallImageList
            End Get
        End Property
    End Class

    Public NotInheritable Class BExGUID
        ''' <summary>
        ''' A new 25-character id per call.
        ''' </summary>
        Public Shared Function GetGuid25() As String
            Return Guid.NewGuid().ToString("N").Substring(0, 25).ToUpper()
        End Function
    End Class

End Namespace
