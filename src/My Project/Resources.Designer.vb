Namespace My.Resources
    ''' <summary>
    ''' Strongly typed access to My Project/Resources.resx.
    ''' </summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SetupMouseTreiber.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property loader() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("loader"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property go() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("go"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _stop() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stop"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property moufiltr() As Byte()
            Get
                Return CType(ResourceManager.GetObject("moufiltr"), Byte())
            End Get
        End Property

        Friend ReadOnly Property jstmouse() As Byte()
            Get
                Return CType(ResourceManager.GetObject("jstmouse"), Byte())
            End Get
        End Property

        Friend ReadOnly Property moufiltr1() As Byte()
            Get
                Return CType(ResourceManager.GetObject("moufiltr1"), Byte())
            End Get
        End Property
    End Module
End Namespace
