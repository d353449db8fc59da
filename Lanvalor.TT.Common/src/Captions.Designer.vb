<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class Captions

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Lanvalor.TT.Common.Captions", GetType(Captions).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property C_0001() As String
        Get
            Return ResourceManager.GetString("C_0001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0002() As String
        Get
            Return ResourceManager.GetString("C_0002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0003() As String
        Get
            Return ResourceManager.GetString("C_0003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0004() As String
        Get
            Return ResourceManager.GetString("C_0004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0005() As String
        Get
            Return ResourceManager.GetString("C_0005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0008() As String
        Get
            Return ResourceManager.GetString("C_0008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0016() As String
        Get
            Return ResourceManager.GetString("C_0016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0023() As String
        Get
            Return ResourceManager.GetString("C_0023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0031() As String
        Get
            Return ResourceManager.GetString("C_0031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0047() As String
        Get
            Return ResourceManager.GetString("C_0047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0050() As String
        Get
            Return ResourceManager.GetString("C_0050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0051() As String
        Get
            Return ResourceManager.GetString("C_0051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0052() As String
        Get
            Return ResourceManager.GetString("C_0052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0053() As String
        Get
            Return ResourceManager.GetString("C_0053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0059() As String
        Get
            Return ResourceManager.GetString("C_0059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0061() As String
        Get
            Return ResourceManager.GetString("C_0061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0062() As String
        Get
            Return ResourceManager.GetString("C_0062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0069() As String
        Get
            Return ResourceManager.GetString("C_0069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0070() As String
        Get
            Return ResourceManager.GetString("C_0070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0071() As String
        Get
            Return ResourceManager.GetString("C_0071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0072() As String
        Get
            Return ResourceManager.GetString("C_0072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0073() As String
        Get
            Return ResourceManager.GetString("C_0073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0076() As String
        Get
            Return ResourceManager.GetString("C_0076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0077() As String
        Get
            Return ResourceManager.GetString("C_0077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0078() As String
        Get
            Return ResourceManager.GetString("C_0078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0079() As String
        Get
            Return ResourceManager.GetString("C_0079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0081() As String
        Get
            Return ResourceManager.GetString("C_0081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0086() As String
        Get
            Return ResourceManager.GetString("C_0086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0088() As String
        Get
            Return ResourceManager.GetString("C_0088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0089() As String
        Get
            Return ResourceManager.GetString("C_0089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0090() As String
        Get
            Return ResourceManager.GetString("C_0090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0091() As String
        Get
            Return ResourceManager.GetString("C_0091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0092() As String
        Get
            Return ResourceManager.GetString("C_0092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0095() As String
        Get
            Return ResourceManager.GetString("C_0095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0096() As String
        Get
            Return ResourceManager.GetString("C_0096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0098() As String
        Get
            Return ResourceManager.GetString("C_0098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0099() As String
        Get
            Return ResourceManager.GetString("C_0099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0100() As String
        Get
            Return ResourceManager.GetString("C_0100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0101() As String
        Get
            Return ResourceManager.GetString("C_0101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0102() As String
        Get
            Return ResourceManager.GetString("C_0102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0103() As String
        Get
            Return ResourceManager.GetString("C_0103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0104() As String
        Get
            Return ResourceManager.GetString("C_0104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0105() As String
        Get
            Return ResourceManager.GetString("C_0105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0106() As String
        Get
            Return ResourceManager.GetString("C_0106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0107() As String
        Get
            Return ResourceManager.GetString("C_0107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0108() As String
        Get
            Return ResourceManager.GetString("C_0108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0109() As String
        Get
            Return ResourceManager.GetString("C_0109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0110() As String
        Get
            Return ResourceManager.GetString("C_0110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0111() As String
        Get
            Return ResourceManager.GetString("C_0111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0112() As String
        Get
            Return ResourceManager.GetString("C_0112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0113() As String
        Get
            Return ResourceManager.GetString("C_0113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0114() As String
        Get
            Return ResourceManager.GetString("C_0114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0115() As String
        Get
            Return ResourceManager.GetString("C_0115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0116() As String
        Get
            Return ResourceManager.GetString("C_0116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0117() As String
        Get
            Return ResourceManager.GetString("C_0117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0118() As String
        Get
            Return ResourceManager.GetString("C_0118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0119() As String
        Get
            Return ResourceManager.GetString("C_0119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0120() As String
        Get
            Return ResourceManager.GetString("C_0120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0121() As String
        Get
            Return ResourceManager.GetString("C_0121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0122() As String
        Get
            Return ResourceManager.GetString("C_0122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0123() As String
        Get
            Return ResourceManager.GetString("C_0123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0124() As String
        Get
            Return ResourceManager.GetString("C_0124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0125() As String
        Get
            Return ResourceManager.GetString("C_0125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0126() As String
        Get
            Return ResourceManager.GetString("C_0126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0127() As String
        Get
            Return ResourceManager.GetString("C_0127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0128() As String
        Get
            Return ResourceManager.GetString("C_0128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0129() As String
        Get
            Return ResourceManager.GetString("C_0129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0130() As String
        Get
            Return ResourceManager.GetString("C_0130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0131() As String
        Get
            Return ResourceManager.GetString("C_0131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0132() As String
        Get
            Return ResourceManager.GetString("C_0132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0133() As String
        Get
            Return ResourceManager.GetString("C_0133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0134() As String
        Get
            Return ResourceManager.GetString("C_0134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0135() As String
        Get
            Return ResourceManager.GetString("C_0135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0136() As String
        Get
            Return ResourceManager.GetString("C_0136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0137() As String
        Get
            Return ResourceManager.GetString("C_0137", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0138() As String
        Get
            Return ResourceManager.GetString("C_0138", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0139() As String
        Get
            Return ResourceManager.GetString("C_0139", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0140() As String
        Get
            Return ResourceManager.GetString("C_0140", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0141() As String
        Get
            Return ResourceManager.GetString("C_0141", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0142() As String
        Get
            Return ResourceManager.GetString("C_0142", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0143() As String
        Get
            Return ResourceManager.GetString("C_0143", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0144() As String
        Get
            Return ResourceManager.GetString("C_0144", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0145() As String
        Get
            Return ResourceManager.GetString("C_0145", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0146() As String
        Get
            Return ResourceManager.GetString("C_0146", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0147() As String
        Get
            Return ResourceManager.GetString("C_0147", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0148() As String
        Get
            Return ResourceManager.GetString("C_0148", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0149() As String
        Get
            Return ResourceManager.GetString("C_0149", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0150() As String
        Get
            Return ResourceManager.GetString("C_0150", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0151() As String
        Get
            Return ResourceManager.GetString("C_0151", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0152() As String
        Get
            Return ResourceManager.GetString("C_0152", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0153() As String
        Get
            Return ResourceManager.GetString("C_0153", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0154() As String
        Get
            Return ResourceManager.GetString("C_0154", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0155() As String
        Get
            Return ResourceManager.GetString("C_0155", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0156() As String
        Get
            Return ResourceManager.GetString("C_0156", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0157() As String
        Get
            Return ResourceManager.GetString("C_0157", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0158() As String
        Get
            Return ResourceManager.GetString("C_0158", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0159() As String
        Get
            Return ResourceManager.GetString("C_0159", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0160() As String
        Get
            Return ResourceManager.GetString("C_0160", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0161() As String
        Get
            Return ResourceManager.GetString("C_0161", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0162() As String
        Get
            Return ResourceManager.GetString("C_0162", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0163() As String
        Get
            Return ResourceManager.GetString("C_0163", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0164() As String
        Get
            Return ResourceManager.GetString("C_0164", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0165() As String
        Get
            Return ResourceManager.GetString("C_0165", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0166() As String
        Get
            Return ResourceManager.GetString("C_0166", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0167() As String
        Get
            Return ResourceManager.GetString("C_0167", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0168() As String
        Get
            Return ResourceManager.GetString("C_0168", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0169() As String
        Get
            Return ResourceManager.GetString("C_0169", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0170() As String
        Get
            Return ResourceManager.GetString("C_0170", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0171() As String
        Get
            Return ResourceManager.GetString("C_0171", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0172() As String
        Get
            Return ResourceManager.GetString("C_0172", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0173() As String
        Get
            Return ResourceManager.GetString("C_0173", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0174() As String
        Get
            Return ResourceManager.GetString("C_0174", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0175() As String
        Get
            Return ResourceManager.GetString("C_0175", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0176() As String
        Get
            Return ResourceManager.GetString("C_0176", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0177() As String
        Get
            Return ResourceManager.GetString("C_0177", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0178() As String
        Get
            Return ResourceManager.GetString("C_0178", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0179() As String
        Get
            Return ResourceManager.GetString("C_0179", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0180() As String
        Get
            Return ResourceManager.GetString("C_0180", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0181() As String
        Get
            Return ResourceManager.GetString("C_0181", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0182() As String
        Get
            Return ResourceManager.GetString("C_0182", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0183() As String
        Get
            Return ResourceManager.GetString("C_0183", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0184() As String
        Get
            Return ResourceManager.GetString("C_0184", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0185() As String
        Get
            Return ResourceManager.GetString("C_0185", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0186() As String
        Get
            Return ResourceManager.GetString("C_0186", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0187() As String
        Get
            Return ResourceManager.GetString("C_0187", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0188() As String
        Get
            Return ResourceManager.GetString("C_0188", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0189() As String
        Get
            Return ResourceManager.GetString("C_0189", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0190() As String
        Get
            Return ResourceManager.GetString("C_0190", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0191() As String
        Get
            Return ResourceManager.GetString("C_0191", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0192() As String
        Get
            Return ResourceManager.GetString("C_0192", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0193() As String
        Get
            Return ResourceManager.GetString("C_0193", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0194() As String
        Get
            Return ResourceManager.GetString("C_0194", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0195() As String
        Get
            Return ResourceManager.GetString("C_0195", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0196() As String
        Get
            Return ResourceManager.GetString("C_0196", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0197() As String
        Get
            Return ResourceManager.GetString("C_0197", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0198() As String
        Get
            Return ResourceManager.GetString("C_0198", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0199() As String
        Get
            Return ResourceManager.GetString("C_0199", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0200() As String
        Get
            Return ResourceManager.GetString("C_0200", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0201() As String
        Get
            Return ResourceManager.GetString("C_0201", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0202() As String
        Get
            Return ResourceManager.GetString("C_0202", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0203() As String
        Get
            Return ResourceManager.GetString("C_0203", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0204() As String
        Get
            Return ResourceManager.GetString("C_0204", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0205() As String
        Get
            Return ResourceManager.GetString("C_0205", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0206() As String
        Get
            Return ResourceManager.GetString("C_0206", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0207() As String
        Get
            Return ResourceManager.GetString("C_0207", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0208() As String
        Get
            Return ResourceManager.GetString("C_0208", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0209() As String
        Get
            Return ResourceManager.GetString("C_0209", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0210() As String
        Get
            Return ResourceManager.GetString("C_0210", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0211() As String
        Get
            Return ResourceManager.GetString("C_0211", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0212() As String
        Get
            Return ResourceManager.GetString("C_0212", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0213() As String
        Get
            Return ResourceManager.GetString("C_0213", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0214() As String
        Get
            Return ResourceManager.GetString("C_0214", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0215() As String
        Get
            Return ResourceManager.GetString("C_0215", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0216() As String
        Get
            Return ResourceManager.GetString("C_0216", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0217() As String
        Get
            Return ResourceManager.GetString("C_0217", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property C_0218() As String
        Get
            Return ResourceManager.GetString("C_0218", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EL_01() As String
        Get
            Return ResourceManager.GetString("EL_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EL_02() As String
        Get
            Return ResourceManager.GetString("EL_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property EL_03() As String
        Get
            Return ResourceManager.GetString("EL_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_01() As String
        Get
            Return ResourceManager.GetString("K_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_02() As String
        Get
            Return ResourceManager.GetString("K_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_03() As String
        Get
            Return ResourceManager.GetString("K_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_04() As String
        Get
            Return ResourceManager.GetString("K_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_05() As String
        Get
            Return ResourceManager.GetString("K_05", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_06() As String
        Get
            Return ResourceManager.GetString("K_06", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_07() As String
        Get
            Return ResourceManager.GetString("K_07", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_08() As String
        Get
            Return ResourceManager.GetString("K_08", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_09() As String
        Get
            Return ResourceManager.GetString("K_09", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property K_10() As String
        Get
            Return ResourceManager.GetString("K_10", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_001() As String
        Get
            Return ResourceManager.GetString("M_001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_002() As String
        Get
            Return ResourceManager.GetString("M_002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_003() As String
        Get
            Return ResourceManager.GetString("M_003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_004() As String
        Get
            Return ResourceManager.GetString("M_004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_005() As String
        Get
            Return ResourceManager.GetString("M_005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_006() As String
        Get
            Return ResourceManager.GetString("M_006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_007() As String
        Get
            Return ResourceManager.GetString("M_007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_008() As String
        Get
            Return ResourceManager.GetString("M_008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_009() As String
        Get
            Return ResourceManager.GetString("M_009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_010() As String
        Get
            Return ResourceManager.GetString("M_010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_011() As String
        Get
            Return ResourceManager.GetString("M_011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_012() As String
        Get
            Return ResourceManager.GetString("M_012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_013() As String
        Get
            Return ResourceManager.GetString("M_013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_014() As String
        Get
            Return ResourceManager.GetString("M_014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_015() As String
        Get
            Return ResourceManager.GetString("M_015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_016() As String
        Get
            Return ResourceManager.GetString("M_016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_017() As String
        Get
            Return ResourceManager.GetString("M_017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_018() As String
        Get
            Return ResourceManager.GetString("M_018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_019() As String
        Get
            Return ResourceManager.GetString("M_019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_020() As String
        Get
            Return ResourceManager.GetString("M_020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_021() As String
        Get
            Return ResourceManager.GetString("M_021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_022() As String
        Get
            Return ResourceManager.GetString("M_022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_023() As String
        Get
            Return ResourceManager.GetString("M_023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_024() As String
        Get
            Return ResourceManager.GetString("M_024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_025() As String
        Get
            Return ResourceManager.GetString("M_025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_026() As String
        Get
            Return ResourceManager.GetString("M_026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_027() As String
        Get
            Return ResourceManager.GetString("M_027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_028() As String
        Get
            Return ResourceManager.GetString("M_028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_029() As String
        Get
            Return ResourceManager.GetString("M_029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_030() As String
        Get
            Return ResourceManager.GetString("M_030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_031() As String
        Get
            Return ResourceManager.GetString("M_031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_032() As String
        Get
            Return ResourceManager.GetString("M_032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_033() As String
        Get
            Return ResourceManager.GetString("M_033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_034() As String
        Get
            Return ResourceManager.GetString("M_034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_035() As String
        Get
            Return ResourceManager.GetString("M_035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_036() As String
        Get
            Return ResourceManager.GetString("M_036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_037() As String
        Get
            Return ResourceManager.GetString("M_037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_038() As String
        Get
            Return ResourceManager.GetString("M_038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_039() As String
        Get
            Return ResourceManager.GetString("M_039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_040() As String
        Get
            Return ResourceManager.GetString("M_040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_041() As String
        Get
            Return ResourceManager.GetString("M_041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_042() As String
        Get
            Return ResourceManager.GetString("M_042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_043() As String
        Get
            Return ResourceManager.GetString("M_043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_044() As String
        Get
            Return ResourceManager.GetString("M_044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_045() As String
        Get
            Return ResourceManager.GetString("M_045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_046() As String
        Get
            Return ResourceManager.GetString("M_046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_047() As String
        Get
            Return ResourceManager.GetString("M_047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_048() As String
        Get
            Return ResourceManager.GetString("M_048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_049() As String
        Get
            Return ResourceManager.GetString("M_049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_050() As String
        Get
            Return ResourceManager.GetString("M_050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_051() As String
        Get
            Return ResourceManager.GetString("M_051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_052() As String
        Get
            Return ResourceManager.GetString("M_052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_053() As String
        Get
            Return ResourceManager.GetString("M_053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_054() As String
        Get
            Return ResourceManager.GetString("M_054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_055() As String
        Get
            Return ResourceManager.GetString("M_055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_056() As String
        Get
            Return ResourceManager.GetString("M_056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_057() As String
        Get
            Return ResourceManager.GetString("M_057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_058() As String
        Get
            Return ResourceManager.GetString("M_058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_059() As String
        Get
            Return ResourceManager.GetString("M_059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_060() As String
        Get
            Return ResourceManager.GetString("M_060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_061() As String
        Get
            Return ResourceManager.GetString("M_061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_062() As String
        Get
            Return ResourceManager.GetString("M_062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_063() As String
        Get
            Return ResourceManager.GetString("M_063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_064() As String
        Get
            Return ResourceManager.GetString("M_064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_065() As String
        Get
            Return ResourceManager.GetString("M_065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_066() As String
        Get
            Return ResourceManager.GetString("M_066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_067() As String
        Get
            Return ResourceManager.GetString("M_067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_068() As String
        Get
            Return ResourceManager.GetString("M_068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_069() As String
        Get
            Return ResourceManager.GetString("M_069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_070() As String
        Get
            Return ResourceManager.GetString("M_070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_071() As String
        Get
            Return ResourceManager.GetString("M_071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_072() As String
        Get
            Return ResourceManager.GetString("M_072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_073() As String
        Get
            Return ResourceManager.GetString("M_073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_074() As String
        Get
            Return ResourceManager.GetString("M_074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_075() As String
        Get
            Return ResourceManager.GetString("M_075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_076() As String
        Get
            Return ResourceManager.GetString("M_076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_077() As String
        Get
            Return ResourceManager.GetString("M_077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_078() As String
        Get
            Return ResourceManager.GetString("M_078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_079() As String
        Get
            Return ResourceManager.GetString("M_079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_080() As String
        Get
            Return ResourceManager.GetString("M_080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_081() As String
        Get
            Return ResourceManager.GetString("M_081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_082() As String
        Get
            Return ResourceManager.GetString("M_082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_083() As String
        Get
            Return ResourceManager.GetString("M_083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_084() As String
        Get
            Return ResourceManager.GetString("M_084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_085() As String
        Get
            Return ResourceManager.GetString("M_085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_086() As String
        Get
            Return ResourceManager.GetString("M_086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_087() As String
        Get
            Return ResourceManager.GetString("M_087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_088() As String
        Get
            Return ResourceManager.GetString("M_088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_089() As String
        Get
            Return ResourceManager.GetString("M_089", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_090() As String
        Get
            Return ResourceManager.GetString("M_090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_091() As String
        Get
            Return ResourceManager.GetString("M_091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_092() As String
        Get
            Return ResourceManager.GetString("M_092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_093() As String
        Get
            Return ResourceManager.GetString("M_093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_094() As String
        Get
            Return ResourceManager.GetString("M_094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_095() As String
        Get
            Return ResourceManager.GetString("M_095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_096() As String
        Get
            Return ResourceManager.GetString("M_096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_097() As String
        Get
            Return ResourceManager.GetString("M_097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_098() As String
        Get
            Return ResourceManager.GetString("M_098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_099() As String
        Get
            Return ResourceManager.GetString("M_099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_100() As String
        Get
            Return ResourceManager.GetString("M_100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_101() As String
        Get
            Return ResourceManager.GetString("M_101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_102() As String
        Get
            Return ResourceManager.GetString("M_102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_103() As String
        Get
            Return ResourceManager.GetString("M_103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_104() As String
        Get
            Return ResourceManager.GetString("M_104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_105() As String
        Get
            Return ResourceManager.GetString("M_105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_106() As String
        Get
            Return ResourceManager.GetString("M_106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_107() As String
        Get
            Return ResourceManager.GetString("M_107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_108() As String
        Get
            Return ResourceManager.GetString("M_108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_109() As String
        Get
            Return ResourceManager.GetString("M_109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_110() As String
        Get
            Return ResourceManager.GetString("M_110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_111() As String
        Get
            Return ResourceManager.GetString("M_111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_112() As String
        Get
            Return ResourceManager.GetString("M_112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_113() As String
        Get
            Return ResourceManager.GetString("M_113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_114() As String
        Get
            Return ResourceManager.GetString("M_114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_115() As String
        Get
            Return ResourceManager.GetString("M_115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_116() As String
        Get
            Return ResourceManager.GetString("M_116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_117() As String
        Get
            Return ResourceManager.GetString("M_117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_118() As String
        Get
            Return ResourceManager.GetString("M_118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_119() As String
        Get
            Return ResourceManager.GetString("M_119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_120() As String
        Get
            Return ResourceManager.GetString("M_120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_121() As String
        Get
            Return ResourceManager.GetString("M_121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_122() As String
        Get
            Return ResourceManager.GetString("M_122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_123() As String
        Get
            Return ResourceManager.GetString("M_123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_124() As String
        Get
            Return ResourceManager.GetString("M_124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_125() As String
        Get
            Return ResourceManager.GetString("M_125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_126() As String
        Get
            Return ResourceManager.GetString("M_126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_127() As String
        Get
            Return ResourceManager.GetString("M_127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_128() As String
        Get
            Return ResourceManager.GetString("M_128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_129() As String
        Get
            Return ResourceManager.GetString("M_129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_130() As String
        Get
            Return ResourceManager.GetString("M_130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_131() As String
        Get
            Return ResourceManager.GetString("M_131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_132() As String
        Get
            Return ResourceManager.GetString("M_132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_133() As String
        Get
            Return ResourceManager.GetString("M_133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_134() As String
        Get
            Return ResourceManager.GetString("M_134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_135() As String
        Get
            Return ResourceManager.GetString("M_135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property M_136() As String
        Get
            Return ResourceManager.GetString("M_136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0001() As String
        Get
            Return ResourceManager.GetString("MSG_0001", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0002() As String
        Get
            Return ResourceManager.GetString("MSG_0002", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0003() As String
        Get
            Return ResourceManager.GetString("MSG_0003", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0004() As String
        Get
            Return ResourceManager.GetString("MSG_0004", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0005() As String
        Get
            Return ResourceManager.GetString("MSG_0005", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0006() As String
        Get
            Return ResourceManager.GetString("MSG_0006", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0007() As String
        Get
            Return ResourceManager.GetString("MSG_0007", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0008() As String
        Get
            Return ResourceManager.GetString("MSG_0008", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0009() As String
        Get
            Return ResourceManager.GetString("MSG_0009", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0010() As String
        Get
            Return ResourceManager.GetString("MSG_0010", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0011() As String
        Get
            Return ResourceManager.GetString("MSG_0011", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0012() As String
        Get
            Return ResourceManager.GetString("MSG_0012", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0013() As String
        Get
            Return ResourceManager.GetString("MSG_0013", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0014() As String
        Get
            Return ResourceManager.GetString("MSG_0014", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0015() As String
        Get
            Return ResourceManager.GetString("MSG_0015", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0016() As String
        Get
            Return ResourceManager.GetString("MSG_0016", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0017() As String
        Get
            Return ResourceManager.GetString("MSG_0017", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0018() As String
        Get
            Return ResourceManager.GetString("MSG_0018", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0019() As String
        Get
            Return ResourceManager.GetString("MSG_0019", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0020() As String
        Get
            Return ResourceManager.GetString("MSG_0020", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0021() As String
        Get
            Return ResourceManager.GetString("MSG_0021", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0022() As String
        Get
            Return ResourceManager.GetString("MSG_0022", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0023() As String
        Get
            Return ResourceManager.GetString("MSG_0023", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0024() As String
        Get
            Return ResourceManager.GetString("MSG_0024", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0025() As String
        Get
            Return ResourceManager.GetString("MSG_0025", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0026() As String
        Get
            Return ResourceManager.GetString("MSG_0026", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0027() As String
        Get
            Return ResourceManager.GetString("MSG_0027", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0028() As String
        Get
            Return ResourceManager.GetString("MSG_0028", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0029() As String
        Get
            Return ResourceManager.GetString("MSG_0029", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0030() As String
        Get
            Return ResourceManager.GetString("MSG_0030", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0031() As String
        Get
            Return ResourceManager.GetString("MSG_0031", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0032() As String
        Get
            Return ResourceManager.GetString("MSG_0032", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0033() As String
        Get
            Return ResourceManager.GetString("MSG_0033", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0034() As String
        Get
            Return ResourceManager.GetString("MSG_0034", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0035() As String
        Get
            Return ResourceManager.GetString("MSG_0035", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0036() As String
        Get
            Return ResourceManager.GetString("MSG_0036", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0037() As String
        Get
            Return ResourceManager.GetString("MSG_0037", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0038() As String
        Get
            Return ResourceManager.GetString("MSG_0038", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0039() As String
        Get
            Return ResourceManager.GetString("MSG_0039", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0040() As String
        Get
            Return ResourceManager.GetString("MSG_0040", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0041() As String
        Get
            Return ResourceManager.GetString("MSG_0041", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0042() As String
        Get
            Return ResourceManager.GetString("MSG_0042", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0043() As String
        Get
            Return ResourceManager.GetString("MSG_0043", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0044() As String
        Get
            Return ResourceManager.GetString("MSG_0044", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0045() As String
        Get
            Return ResourceManager.GetString("MSG_0045", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0046() As String
        Get
            Return ResourceManager.GetString("MSG_0046", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0047() As String
        Get
            Return ResourceManager.GetString("MSG_0047", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0048() As String
        Get
            Return ResourceManager.GetString("MSG_0048", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0049() As String
        Get
            Return ResourceManager.GetString("MSG_0049", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0050() As String
        Get
            Return ResourceManager.GetString("MSG_0050", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0051() As String
        Get
            Return ResourceManager.GetString("MSG_0051", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0052() As String
        Get
            Return ResourceManager.GetString("MSG_0052", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0053() As String
        Get
            Return ResourceManager.GetString("MSG_0053", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0054() As String
        Get
            Return ResourceManager.GetString("MSG_0054", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0055() As String
        Get
            Return ResourceManager.GetString("MSG_0055", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0056() As String
        Get
            Return ResourceManager.GetString("MSG_0056", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0057() As String
        Get
            Return ResourceManager.GetString("MSG_0057", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0058() As String
        Get
            Return ResourceManager.GetString("MSG_0058", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0059() As String
        Get
            Return ResourceManager.GetString("MSG_0059", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0060() As String
        Get
            Return ResourceManager.GetString("MSG_0060", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0061() As String
        Get
            Return ResourceManager.GetString("MSG_0061", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0062() As String
        Get
            Return ResourceManager.GetString("MSG_0062", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0063() As String
        Get
            Return ResourceManager.GetString("MSG_0063", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0064() As String
        Get
            Return ResourceManager.GetString("MSG_0064", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0065() As String
        Get
            Return ResourceManager.GetString("MSG_0065", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0066() As String
        Get
            Return ResourceManager.GetString("MSG_0066", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0067() As String
        Get
            Return ResourceManager.GetString("MSG_0067", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0068() As String
        Get
            Return ResourceManager.GetString("MSG_0068", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0069() As String
        Get
            Return ResourceManager.GetString("MSG_0069", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0070() As String
        Get
            Return ResourceManager.GetString("MSG_0070", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0071() As String
        Get
            Return ResourceManager.GetString("MSG_0071", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0072() As String
        Get
            Return ResourceManager.GetString("MSG_0072", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0073() As String
        Get
            Return ResourceManager.GetString("MSG_0073", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0074() As String
        Get
            Return ResourceManager.GetString("MSG_0074", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0075() As String
        Get
            Return ResourceManager.GetString("MSG_0075", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0076() As String
        Get
            Return ResourceManager.GetString("MSG_0076", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0077() As String
        Get
            Return ResourceManager.GetString("MSG_0077", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0078() As String
        Get
            Return ResourceManager.GetString("MSG_0078", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0079() As String
        Get
            Return ResourceManager.GetString("MSG_0079", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0080() As String
        Get
            Return ResourceManager.GetString("MSG_0080", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0081() As String
        Get
            Return ResourceManager.GetString("MSG_0081", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0082() As String
        Get
            Return ResourceManager.GetString("MSG_0082", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0083() As String
        Get
            Return ResourceManager.GetString("MSG_0083", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0084() As String
        Get
            Return ResourceManager.GetString("MSG_0084", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0085() As String
        Get
            Return ResourceManager.GetString("MSG_0085", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0086() As String
        Get
            Return ResourceManager.GetString("MSG_0086", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0087() As String
        Get
            Return ResourceManager.GetString("MSG_0087", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0088() As String
        Get
            Return ResourceManager.GetString("MSG_0088", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0090() As String
        Get
            Return ResourceManager.GetString("MSG_0090", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0091() As String
        Get
            Return ResourceManager.GetString("MSG_0091", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0092() As String
        Get
            Return ResourceManager.GetString("MSG_0092", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0093() As String
        Get
            Return ResourceManager.GetString("MSG_0093", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0094() As String
        Get
            Return ResourceManager.GetString("MSG_0094", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0095() As String
        Get
            Return ResourceManager.GetString("MSG_0095", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0096() As String
        Get
            Return ResourceManager.GetString("MSG_0096", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0097() As String
        Get
            Return ResourceManager.GetString("MSG_0097", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0098() As String
        Get
            Return ResourceManager.GetString("MSG_0098", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0099() As String
        Get
            Return ResourceManager.GetString("MSG_0099", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0100() As String
        Get
            Return ResourceManager.GetString("MSG_0100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0101() As String
        Get
            Return ResourceManager.GetString("MSG_0101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0102() As String
        Get
            Return ResourceManager.GetString("MSG_0102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0103() As String
        Get
            Return ResourceManager.GetString("MSG_0103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0104() As String
        Get
            Return ResourceManager.GetString("MSG_0104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0105() As String
        Get
            Return ResourceManager.GetString("MSG_0105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0106() As String
        Get
            Return ResourceManager.GetString("MSG_0106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0107() As String
        Get
            Return ResourceManager.GetString("MSG_0107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0108() As String
        Get
            Return ResourceManager.GetString("MSG_0108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0109() As String
        Get
            Return ResourceManager.GetString("MSG_0109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0110() As String
        Get
            Return ResourceManager.GetString("MSG_0110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0111() As String
        Get
            Return ResourceManager.GetString("MSG_0111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0112() As String
        Get
            Return ResourceManager.GetString("MSG_0112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0113() As String
        Get
            Return ResourceManager.GetString("MSG_0113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0114() As String
        Get
            Return ResourceManager.GetString("MSG_0114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0115() As String
        Get
            Return ResourceManager.GetString("MSG_0115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0116() As String
        Get
            Return ResourceManager.GetString("MSG_0116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0117() As String
        Get
            Return ResourceManager.GetString("MSG_0117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0118() As String
        Get
            Return ResourceManager.GetString("MSG_0118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0119() As String
        Get
            Return ResourceManager.GetString("MSG_0119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0120() As String
        Get
            Return ResourceManager.GetString("MSG_0120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0121() As String
        Get
            Return ResourceManager.GetString("MSG_0121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0122() As String
        Get
            Return ResourceManager.GetString("MSG_0122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0123() As String
        Get
            Return ResourceManager.GetString("MSG_0123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0124() As String
        Get
            Return ResourceManager.GetString("MSG_0124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0125() As String
        Get
            Return ResourceManager.GetString("MSG_0125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0126() As String
        Get
            Return ResourceManager.GetString("MSG_0126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0127() As String
        Get
            Return ResourceManager.GetString("MSG_0127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0128() As String
        Get
            Return ResourceManager.GetString("MSG_0128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0129() As String
        Get
            Return ResourceManager.GetString("MSG_0129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0130() As String
        Get
            Return ResourceManager.GetString("MSG_0130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0131() As String
        Get
            Return ResourceManager.GetString("MSG_0131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0132() As String
        Get
            Return ResourceManager.GetString("MSG_0132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0133() As String
        Get
            Return ResourceManager.GetString("MSG_0133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0134() As String
        Get
            Return ResourceManager.GetString("MSG_0134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0135() As String
        Get
            Return ResourceManager.GetString("MSG_0135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0136() As String
        Get
            Return ResourceManager.GetString("MSG_0136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0137() As String
        Get
            Return ResourceManager.GetString("MSG_0137", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0138() As String
        Get
            Return ResourceManager.GetString("MSG_0138", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0139() As String
        Get
            Return ResourceManager.GetString("MSG_0139", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0140() As String
        Get
            Return ResourceManager.GetString("MSG_0140", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0141() As String
        Get
            Return ResourceManager.GetString("MSG_0141", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0142() As String
        Get
            Return ResourceManager.GetString("MSG_0142", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0143() As String
        Get
            Return ResourceManager.GetString("MSG_0143", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0144() As String
        Get
            Return ResourceManager.GetString("MSG_0144", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0145() As String
        Get
            Return ResourceManager.GetString("MSG_0145", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0146() As String
        Get
            Return ResourceManager.GetString("MSG_0146", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0147() As String
        Get
            Return ResourceManager.GetString("MSG_0147", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0148() As String
        Get
            Return ResourceManager.GetString("MSG_0148", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0149() As String
        Get
            Return ResourceManager.GetString("MSG_0149", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0150() As String
        Get
            Return ResourceManager.GetString("MSG_0150", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0151() As String
        Get
            Return ResourceManager.GetString("MSG_0151", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0152() As String
        Get
            Return ResourceManager.GetString("MSG_0152", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0153() As String
        Get
            Return ResourceManager.GetString("MSG_0153", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0154() As String
        Get
            Return ResourceManager.GetString("MSG_0154", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0155() As String
        Get
            Return ResourceManager.GetString("MSG_0155", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0156() As String
        Get
            Return ResourceManager.GetString("MSG_0156", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0157() As String
        Get
            Return ResourceManager.GetString("MSG_0157", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0158() As String
        Get
            Return ResourceManager.GetString("MSG_0158", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0159() As String
        Get
            Return ResourceManager.GetString("MSG_0159", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0160() As String
        Get
            Return ResourceManager.GetString("MSG_0160", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property msg_0161() As String
        Get
            Return ResourceManager.GetString("msg_0161", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0162() As String
        Get
            Return ResourceManager.GetString("MSG_0162", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0163() As String
        Get
            Return ResourceManager.GetString("MSG_0163", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0164() As String
        Get
            Return ResourceManager.GetString("MSG_0164", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0165() As String
        Get
            Return ResourceManager.GetString("MSG_0165", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0166() As String
        Get
            Return ResourceManager.GetString("MSG_0166", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0167() As String
        Get
            Return ResourceManager.GetString("MSG_0167", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MSG_0168() As String
        Get
            Return ResourceManager.GetString("MSG_0168", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_01() As String
        Get
            Return ResourceManager.GetString("MT_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_02() As String
        Get
            Return ResourceManager.GetString("MT_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_03() As String
        Get
            Return ResourceManager.GetString("MT_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_04() As String
        Get
            Return ResourceManager.GetString("MT_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_05() As String
        Get
            Return ResourceManager.GetString("MT_05", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_06() As String
        Get
            Return ResourceManager.GetString("MT_06", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_07() As String
        Get
            Return ResourceManager.GetString("MT_07", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_09() As String
        Get
            Return ResourceManager.GetString("MT_09", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_10() As String
        Get
            Return ResourceManager.GetString("MT_10", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_11() As String
        Get
            Return ResourceManager.GetString("MT_11", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_12() As String
        Get
            Return ResourceManager.GetString("MT_12", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_14() As String
        Get
            Return ResourceManager.GetString("MT_14", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_16() As String
        Get
            Return ResourceManager.GetString("MT_16", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MT_20() As String
        Get
            Return ResourceManager.GetString("MT_20", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OS_01() As String
        Get
            Return ResourceManager.GetString("OS_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OS_02() As String
        Get
            Return ResourceManager.GetString("OS_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OS_03() As String
        Get
            Return ResourceManager.GetString("OS_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PS_01() As String
        Get
            Return ResourceManager.GetString("PS_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PS_02() As String
        Get
            Return ResourceManager.GetString("PS_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PS_03() As String
        Get
            Return ResourceManager.GetString("PS_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PS_04() As String
        Get
            Return ResourceManager.GetString("PS_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PS_05() As String
        Get
            Return ResourceManager.GetString("PS_05", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PT_01() As String
        Get
            Return ResourceManager.GetString("PT_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PT_02() As String
        Get
            Return ResourceManager.GetString("PT_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property PT_03() As String
        Get
            Return ResourceManager.GetString("PT_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Q_01() As String
        Get
            Return ResourceManager.GetString("Q_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Q_02() As String
        Get
            Return ResourceManager.GetString("Q_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Q_03() As String
        Get
            Return ResourceManager.GetString("Q_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Q_04() As String
        Get
            Return ResourceManager.GetString("Q_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_01() As String
        Get
            Return ResourceManager.GetString("QAc_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_02() As String
        Get
            Return ResourceManager.GetString("QAc_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_03() As String
        Get
            Return ResourceManager.GetString("QAc_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_04() As String
        Get
            Return ResourceManager.GetString("QAc_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_05() As String
        Get
            Return ResourceManager.GetString("QAc_05", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_06() As String
        Get
            Return ResourceManager.GetString("QAc_06", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_07() As String
        Get
            Return ResourceManager.GetString("QAc_07", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QAc_08() As String
        Get
            Return ResourceManager.GetString("QAc_08", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QS_01() As String
        Get
            Return ResourceManager.GetString("QS_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QS_02() As String
        Get
            Return ResourceManager.GetString("QS_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QS_03() As String
        Get
            Return ResourceManager.GetString("QS_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property QS_04() As String
        Get
            Return ResourceManager.GetString("QS_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_01() As String
        Get
            Return ResourceManager.GetString("ST_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_02() As String
        Get
            Return ResourceManager.GetString("ST_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_03() As String
        Get
            Return ResourceManager.GetString("ST_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_04() As String
        Get
            Return ResourceManager.GetString("ST_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_05() As String
        Get
            Return ResourceManager.GetString("ST_05", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_06() As String
        Get
            Return ResourceManager.GetString("ST_06", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_07() As String
        Get
            Return ResourceManager.GetString("ST_07", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_08() As String
        Get
            Return ResourceManager.GetString("ST_08", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ST_99() As String
        Get
            Return ResourceManager.GetString("ST_99", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SUT_01() As String
        Get
            Return ResourceManager.GetString("SUT_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SUT_02() As String
        Get
            Return ResourceManager.GetString("SUT_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property SUT_03() As String
        Get
            Return ResourceManager.GetString("SUT_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TM_01() As String
        Get
            Return ResourceManager.GetString("TM_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TM_02() As String
        Get
            Return ResourceManager.GetString("TM_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TM_03() As String
        Get
            Return ResourceManager.GetString("TM_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property TM_04() As String
        Get
            Return ResourceManager.GetString("TM_04", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UG_01() As String
        Get
            Return ResourceManager.GetString("UG_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UG_02() As String
        Get
            Return ResourceManager.GetString("UG_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UL_01() As String
        Get
            Return ResourceManager.GetString("UL_01", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UL_02() As String
        Get
            Return ResourceManager.GetString("UL_02", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UL_03() As String
        Get
            Return ResourceManager.GetString("UL_03", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UL_04() As String
        Get
            Return ResourceManager.GetString("UL_04", resourceCulture)
        End Get
    End Property
End Class
