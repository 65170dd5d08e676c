Namespace My.Resources

    ''' <summary>
    ''' The program's images (My/Resources.resx).
    ''' </summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PelmeDor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _1449845639_Send() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_1449845639_Send"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1449845639_Send_orange() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_1449845639_Send_orange"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property if_file_173011() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("if_file_173011"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_renew_4168571() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_renew_4168571"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
