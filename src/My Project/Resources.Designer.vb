Namespace My.Resources

    '''<summary>
    '''  The program's sounds, read from My Project\Resources.resx.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property emergency022() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("emergency022")
            End Get
        End Property

        Friend ReadOnly Property Windows_Print_complete() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Windows_Print_complete")
            End Get
        End Property

        Friend ReadOnly Property Windows_Ringin() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Windows_Ringin")
            End Get
        End Property
    End Module
End Namespace
