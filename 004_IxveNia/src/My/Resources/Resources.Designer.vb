Namespace My.Resources

    '''<summary>
    '''  The message strings of IxveNia, read from the embedded resources IxveNia.Resources
    '''  (My/Resources.resx).
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("IxveNia.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  押し出しの高さが 0 以下です。 (SolneviaSolid3D: a height of zero or less)
        '''</summary>
        Friend ReadOnly Property SOLNEVIA_MSG_EXTRUDE_LESS_ZERO() As String
            Get
                Return ResourceManager.GetString("SOLNEVIA_MSG_EXTRUDE_LESS_ZERO", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  半径が 0 以下です。 (SolneviaArc, SolneviaCircle: a radius of zero or less)
        '''</summary>
        Friend ReadOnly Property SOLNEVIA_MSG_RADIUS_LESS_ZERO() As String
            Get
                Return ResourceManager.GetString("SOLNEVIA_MSG_RADIUS_LESS_ZERO", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  始点と終点が同じ位置です。 (SolneviaDBObject: start and end point are the same)
        '''</summary>
        Friend ReadOnly Property SOLNEVIA_MSG_SAME_POSITION() As String
            Get
                Return ResourceManager.GetString("SOLNEVIA_MSG_SAME_POSITION", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  *キャンセル* (SolneviaPrompt: the user cancelled the prompt)
        '''</summary>
        Friend ReadOnly Property SOLNEVIA_PROMPT_CANCEL() As String
            Get
                Return ResourceManager.GetString("SOLNEVIA_PROMPT_CANCEL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  文字列の入力に失敗しました。 (SolneviaPrompt: the string prompt ended in an error)
        '''</summary>
        Friend ReadOnly Property SOLNEVIA_PROMPT_GET_STRING() As String
            Get
                Return ResourceManager.GetString("SOLNEVIA_PROMPT_GET_STRING", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
