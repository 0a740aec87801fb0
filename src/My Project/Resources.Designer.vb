Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up the images in Resources.resx.
    '''</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property apple() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("apple"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bug() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bug"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BugSnake() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BugSnake"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Candy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Candy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property snake() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("snake"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StartBild() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartBild"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
