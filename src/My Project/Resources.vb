Namespace My.Resources
    ''' <summary>The images of Resources.resx.</summary>
    Friend Module Resources
        ''' <summary>
        ''' The images are looked up under this base name among the assembly's embedded resources.
        ''' </summary>
        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("PotwierdzanieZamowienGT.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property Cancel_16x16 As Bitmap
            Get
                ' A name missing from the resources gives Nothing, which CType passes on as a
                ' Nothing Bitmap.
                Return CType(resourceMan.GetObject("Cancel_16x16"), Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save_16x16 As Bitmap
            Get
                Return CType(resourceMan.GetObject("Save_16x16"), Bitmap)
            End Get
        End Property
    End Module
End Namespace
