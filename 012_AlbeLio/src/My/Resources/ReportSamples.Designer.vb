Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ReportSamples
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlbeLio.ReportSamples", GetType(ReportSamples).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property S1_sample() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S1_sample", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S10_IScore() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S10_IScore", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S11_M2MR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S11_M2MR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S12_WO() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S12_WO", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S13_PQC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S13_PQC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S14_DC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S14_DC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S15_RDE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S15_RDE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S16_RS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S16_RS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S17_RBG() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S17_RBG", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S18_GC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S18_GC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S19_GPR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S19_GPR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S2_GRBQ() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S2_GRBQ", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S20_PR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S20_PR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S21_RBP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S21_RBP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S22_RBPAD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S22_RBPAD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S23_RBPRD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S23_RBPRD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S3_RBQ() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S3_RBQ", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S4_EPL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S4_EPL", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S5_WPL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S5_WPL", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S6_GS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S6_GS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S7_IS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S7_IS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S8_OS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S8_OS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property S9_TAS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S9_TAS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Class
End Namespace
