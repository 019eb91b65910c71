' Blank placeholders for the pictures of the Print dialog's chart buttons: the artwork is not
' part of this repository.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private Function Blank() As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(16, 16)
        End Function

        Friend ReadOnly Property A4() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid8T_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid8B_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid8L_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid8R_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid16T_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid16B_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid16L_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid16R_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid32L_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Grid32R_small() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Marian1() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property Marian2() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property egg_up() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property egg_down() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property list() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property tv_left() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property tv_right() As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

    End Module

End Namespace
