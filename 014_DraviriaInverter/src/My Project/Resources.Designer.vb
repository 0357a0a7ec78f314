Namespace My.Resources
    ''' <summary>
    ''' The images the translator page shows on its undo/redo menu items and arrow. They are blank
    ''' placeholders (16 x 16, transparent) standing in for the icons, which are not in the project.
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property Edit_UndoHS() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Edit_RedoHS() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
        Friend ReadOnly Property RightArrowHS() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
        Friend ReadOnly Property RightArrow() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
    End Module
End Namespace
