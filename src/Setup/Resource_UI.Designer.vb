Option Strict On
Option Explicit On


'''<summary>
'''  지역화된 문자열 등을 찾기 위한 강력한 형식의 리소스 클래스입니다.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Class Resource_UI

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  이 클래스에서 사용하는 캐시된 ResourceManager 인스턴스를 반환합니다.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resource_UI", GetType(Resource_UI).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  이 강력한 형식의 리소스 클래스를 사용하여 모든 리소스에 대한 현재 스레드의 CurrentUICulture
    '''  속성을 재정의합니다.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  System.Byte[] 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property Core_Messenger() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("Core_Messenger", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    '''<summary>
    '''  System.Byte[] 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property Core_Messenger_Server() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("Core_Messenger_Server", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    '''<summary>
    '''  System.Byte[] 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property Core_Messenger_Server_Manager() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("Core_Messenger_Server_Manager", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    '''<summary>
    '''  System.Byte[] 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property RuntimeLibrary() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("RuntimeLibrary", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 닫기1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 닫기2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 닫기3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_로고() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_로고", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_설치시작1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_설치시작1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_설치시작2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_설치시작2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_설치시작3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_설치시작3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_제거시작1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_제거시작1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_제거시작2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_제거시작2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_제거시작3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_제거시작3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 메인화면_하단상태바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메인화면_하단상태바", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 진행바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("진행바", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 체크박스() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("체크박스", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 체크박스_선택() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("체크박스_선택", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 최소화1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 최소화2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 최소화3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Bitmap 형식의 지역화된 리소스를 찾는 데 사용합니다.
    '''</summary>
    Friend Shared ReadOnly Property 타이틀바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("타이틀바", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property
End Class
