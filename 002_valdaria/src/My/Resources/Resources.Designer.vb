Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("valdaria.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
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
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ArrayEdge() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ArrayEdge", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property Beam0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Beam0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property Beam1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Beam1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ColumnC0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnC0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ColumnC1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnC1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ColumnCS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnCS", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ColumnR0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnR0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ColumnR1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnR1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property ColumnRS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnRS", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenCB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenCB", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenCL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenCL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenCR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenCR", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenCT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenCT", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenNB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenNB", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenNL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenNL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenNR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenNR", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DanmenNT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DanmenNT", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaBL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaBL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaBL0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaBL0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaBR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaBR", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaBR0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaBR0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaTL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaTL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaTL0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaTL0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaTR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaTR", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DeltaTR0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeltaTR0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM1L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM1L", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM1R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM1R", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM2L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM2L", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM2R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM2R", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM3L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM3L", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIM3R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIM3R", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property DIMwhite() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DIMwhite", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property Rectan() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Rectan", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property SteelC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SteelC", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property SteelH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SteelH", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property SteelL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SteelL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property SteelP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SteelP", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property TopLine() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TopLine", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property U2_53() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U2_53", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property U2_54() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U2_54", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property U2_55() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("U2_55", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property WallD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WallD", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  指定されたバイナリ形式のデータを検索します。
        '''</summary>
        Friend ReadOnly Property WallU() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WallU", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
