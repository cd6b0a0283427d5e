Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MelbeTec.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property _1_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _10_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_10_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _10_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_10_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _10_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_10_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1000_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1001_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1001_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1002_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1002_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1003_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1003_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _11_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_11_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _11_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_11_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _11_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_11_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _12_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_12_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _12_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_12_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _12_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_12_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _12_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_12_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _13_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_13_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _13_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_13_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _13_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_13_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _13_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_13_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _14_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_14_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _14_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_14_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _14_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_14_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _14_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_14_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _15_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_15_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _15_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_15_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _15_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_15_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _15_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_15_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _17_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_17_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _17_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_17_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _17_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_17_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _17_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_17_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _18_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_18_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _18_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_18_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _18_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_18_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _18_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_18_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _19_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_19_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _19_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_19_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _19_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_19_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _19_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_19_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _20_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_20_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _20_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_20_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _20_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_20_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _20_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_20_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _21_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_21_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _21_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_21_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _21_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_21_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _21_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_21_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _22_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _22_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _22_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _22_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _22_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _23_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _23_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _23_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _23_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _23_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _24_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _24_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _24_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _24_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _24_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _25_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _25_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _25_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _25_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _25_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _26_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_26_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _26_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_26_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _26_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_26_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _26_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_26_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _27_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_27_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _27_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_27_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _27_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_27_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _27_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_27_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _28_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_28_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _28_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_28_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _28_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_28_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _28_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_28_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _29_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_29_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _29_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_29_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _29_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_29_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _29_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_29_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _30_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_30_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _30_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_30_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _30_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_30_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _30_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_30_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _31_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_31_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _31_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_31_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _31_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_31_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _31_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_31_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _32_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_32_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _32_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_32_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _32_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_32_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _33_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_33_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _33_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_33_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _33_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_33_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _34_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_34_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _34_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_34_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _34_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_34_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _35_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_35_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _35_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_35_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _35_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_35_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _36_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_36_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _36_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_36_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _40_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_40_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _40_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_40_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _40_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_40_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _40_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_40_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _41_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_41_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _41_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_41_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _41_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_41_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _41_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_41_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _42_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_42_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _42_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_42_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _42_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_42_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _42_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_42_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _43_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_43_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _43_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_43_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _43_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_43_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _43_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_43_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _45_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_45_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _45_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_45_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _45_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_45_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _46_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_46_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _46_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_46_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _46_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_46_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _47_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_47_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _47_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_47_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _47_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_47_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _48_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_48_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _48_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_48_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _48_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_48_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _49_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_49_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _49_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_49_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _49_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_49_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _8_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_8_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _8_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_8_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _8_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_8_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _9_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_9_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _9_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_9_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _9_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_9_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _96_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_96_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _97_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_97_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _98_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_98_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _99_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_99_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy_icon1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy_icon1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cut_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cut_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cut_icon1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cut_icon1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Not_Ok_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Not_Ok_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ok_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paste_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("paste_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paste_icon1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("paste_icon1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_column_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_column_add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_column_delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_column_delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_row_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_row_add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_row_delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("table_row_delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
