Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The script texts the HTML export writes into an exported map's pages (Resources.resx).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Renvarex.ProcessNavigator.Common.ProcessObjects.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property frameset_js() As String
            Get
                Return ResourceManager.GetString("frameset_js")
            End Get
        End Property

        Friend ReadOnly Property GETHLACTION_FUNCTION_NEW() As String
            Get
                Return ResourceManager.GetString("GETHLACTION_FUNCTION_NEW")
            End Get
        End Property

        Friend ReadOnly Property SHOWMENU_FUNCTION_NEW() As String
            Get
                Return ResourceManager.GetString("SHOWMENU_FUNCTION_NEW")
            End Get
        End Property

        Friend ReadOnly Property CREATEHLOBJ_FUNCTION_NEW() As String
            Get
                Return ResourceManager.GetString("CREATEHLOBJ_FUNCTION_NEW")
            End Get
        End Property
    End Module
End Namespace
