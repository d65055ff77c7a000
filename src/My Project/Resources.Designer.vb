Namespace My.Resources
    
    'The strongly typed resources of My Project\Resources.resx, as the resource designer writes them.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Evmeria.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
        
        Friend ReadOnly Property _64bitSQLSysClrTypes() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_64bitSQLSysClrTypes"), Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _64bitSharedManagementObjects() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_64bitSharedManagementObjects"), Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _32bitSQLSysClrTypes() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_32bitSQLSysClrTypes"), Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _32bitSharedManagementObjects() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_32bitSharedManagementObjects"), Byte())
            End Get
        End Property
    End Module
End Namespace
