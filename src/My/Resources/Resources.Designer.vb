Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  クラスは、ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("EVMtool_intl.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースに対し、
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  System.Drawing.Bitmap 型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property arrowLeft() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrowLeft", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  System.Drawing.Bitmap 型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property arrowRight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrowRight", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property ButtonBase_1() As String
            Get
                Return ResourceManager.GetString("ButtonBase_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property ButtonWBS_1() As String
            Get
                Return ResourceManager.GetString("ButtonWBS_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property ButtonWBS_2() As String
            Get
                Return ResourceManager.GetString("ButtonWBS_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property ButtonWBS_3() As String
            Get
                Return ResourceManager.GetString("ButtonWBS_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Dialog_Abend_1() As String
            Get
                Return ResourceManager.GetString("Dialog_Abend_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Dialog_Confirm() As String
            Get
                Return ResourceManager.GetString("Dialog_Confirm", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Dialog_Error() As String
            Get
                Return ResourceManager.GetString("Dialog_Error", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Dialog_Error_1() As String
            Get
                Return ResourceManager.GetString("Dialog_Error_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Dialog_Info() As String
            Get
                Return ResourceManager.GetString("Dialog_Info", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarForm_1() As String
            Get
                Return ResourceManager.GetString("MsgCalendarForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_1() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_1_1() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_2_1() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_2_2() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_3_1() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_3_2() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_3_3() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_4_1() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgCalendarHandler_4_2() As String
            Get
                Return ResourceManager.GetString("MsgCalendarHandler_4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_1_1() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_1_2() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_2_1() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_2_2() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_2_3() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_2_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_2_4() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_2_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_2_5() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_2_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_3_1() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_3_2() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_3_3() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_3_4() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_3_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgEVMHandler_3_5() As String
            Get
                Return ResourceManager.GetString("MsgEVMHandler_3_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseForm_1() As String
            Get
                Return ResourceManager.GetString("MsgLicenseForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseForm_2() As String
            Get
                Return ResourceManager.GetString("MsgLicenseForm_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_1() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_2() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_3() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_4_1() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_4_2() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_5() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgLicenseText_6() As String
            Get
                Return ResourceManager.GetString("MsgLicenseText_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgMainClass_1() As String
            Get
                Return ResourceManager.GetString("MsgMainClass_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgMainClass_2_1() As String
            Get
                Return ResourceManager.GetString("MsgMainClass_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgMainClass_2_2() As String
            Get
                Return ResourceManager.GetString("MsgMainClass_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgMainClass_3() As String
            Get
                Return ResourceManager.GetString("MsgMainClass_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResAddForm_1_1() As String
            Get
                Return ResourceManager.GetString("MsgResAddForm_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResAddForm_1_2() As String
            Get
                Return ResourceManager.GetString("MsgResAddForm_1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResAddForm_1_3() As String
            Get
                Return ResourceManager.GetString("MsgResAddForm_1_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResEditForm_1() As String
            Get
                Return ResourceManager.GetString("MsgResEditForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResEditForm_2() As String
            Get
                Return ResourceManager.GetString("MsgResEditForm_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResEditForm_3() As String
            Get
                Return ResourceManager.GetString("MsgResEditForm_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResEditForm_4() As String
            Get
                Return ResourceManager.GetString("MsgResEditForm_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResPlanForm_1() As String
            Get
                Return ResourceManager.GetString("MsgResPlanForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgResPlanForm_2() As String
            Get
                Return ResourceManager.GetString("MsgResPlanForm_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgThisWorkBook_1_1() As String
            Get
                Return ResourceManager.GetString("MsgThisWorkBook_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgThisWorkBook_1_2() As String
            Get
                Return ResourceManager.GetString("MsgThisWorkBook_1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgThisWorkBook_1_3() As String
            Get
                Return ResourceManager.GetString("MsgThisWorkBook_1_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_1_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_1_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_2_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_2_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_3_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_3_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_4_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSFormHandler_4_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSFormHandler_4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_3_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_3_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_4_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_4_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_3() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_4() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_5() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_6() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_7() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_5_8() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_5_8", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_6_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_6_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_6_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_6_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_7_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_7_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_8_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_8_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_9_1() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_9_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_9_2() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_9_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_9_3() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_9_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_9_4() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_9_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_9_5() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_9_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property MsgWBSHandler_9_6() As String
            Get
                Return ResourceManager.GetString("MsgWBSHandler_9_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_1() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_2() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_3() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_4() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_5() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_6() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextAnalysisHandler_7() As String
            Get
                Return ResourceManager.GetString("TextAnalysisHandler_7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarForm_1() As String
            Get
                Return ResourceManager.GetString("TextCalendarForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarForm_2() As String
            Get
                Return ResourceManager.GetString("TextCalendarForm_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarForm_3() As String
            Get
                Return ResourceManager.GetString("TextCalendarForm_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarForm_4() As String
            Get
                Return ResourceManager.GetString("TextCalendarForm_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarForm_5() As String
            Get
                Return ResourceManager.GetString("TextCalendarForm_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarForm_6() As String
            Get
                Return ResourceManager.GetString("TextCalendarForm_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarFormHandler_1() As String
            Get
                Return ResourceManager.GetString("TextCalendarFormHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextCalendarHandler_1() As String
            Get
                Return ResourceManager.GetString("TextCalendarHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_1() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_2() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_3() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_4() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_5() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_6() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_7() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextComboBoxEvent_8() As String
            Get
                Return ResourceManager.GetString("TextComboBoxEvent_8", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextEVMHandler_1() As String
            Get
                Return ResourceManager.GetString("TextEVMHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextEVMHandler_2() As String
            Get
                Return ResourceManager.GetString("TextEVMHandler_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextGanttHandler_1() As String
            Get
                Return ResourceManager.GetString("TextGanttHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextGanttHandler_2() As String
            Get
                Return ResourceManager.GetString("TextGanttHandler_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClick_1() As String
            Get
                Return ResourceManager.GetString("TextRClick_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClick_2() As String
            Get
                Return ResourceManager.GetString("TextRClick_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClick_3() As String
            Get
                Return ResourceManager.GetString("TextRClick_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClick_4() As String
            Get
                Return ResourceManager.GetString("TextRClick_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClick_5() As String
            Get
                Return ResourceManager.GetString("TextRClick_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClickError_1() As String
            Get
                Return ResourceManager.GetString("TextRClickError_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextRClickError_2() As String
            Get
                Return ResourceManager.GetString("TextRClickError_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextResEditForm_1() As String
            Get
                Return ResourceManager.GetString("TextResEditForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextResEditForm_2() As String
            Get
                Return ResourceManager.GetString("TextResEditForm_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextResPlanForm_1() As String
            Get
                Return ResourceManager.GetString("TextResPlanForm_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextResPlanForm_2() As String
            Get
                Return ResourceManager.GetString("TextResPlanForm_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextResPlanForm_3() As String
            Get
                Return ResourceManager.GetString("TextResPlanForm_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextResPlanForm_4() As String
            Get
                Return ResourceManager.GetString("TextResPlanForm_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_1() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_2() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_3() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_4() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_5() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_6() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSFormHandler_1_7() As String
            Get
                Return ResourceManager.GetString("TextWBSFormHandler_1_7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWBSHandler_1() As String
            Get
                Return ResourceManager.GetString("TextWBSHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWorkLoadHandler_1() As String
            Get
                Return ResourceManager.GetString("TextWorkLoadHandler_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TextWorkLoadHandler_2() As String
            Get
                Return ResourceManager.GetString("TextWorkLoadHandler_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_1() As String
            Get
                Return ResourceManager.GetString("TitleSht1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_1_N() As String
            Get
                Return ResourceManager.GetString("TitleSht1_1_N", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_1() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_2() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_3() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_4() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_4_1() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_5() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_5_1() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_2_5_2() As String
            Get
                Return ResourceManager.GetString("TitleSht1_2_5_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3_1() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3_2() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3_3() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3_4() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3_5() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_3_6() As String
            Get
                Return ResourceManager.GetString("TitleSht1_3_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4_1() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4_2() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4_3() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4_4() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4_5() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht1_4_N() As String
            Get
                Return ResourceManager.GetString("TitleSht1_4_N", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2() As String
            Get
                Return ResourceManager.GetString("TitleSht2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_C_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_C_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_C_2() As String
            Get
                Return ResourceManager.GetString("TitleSht2_C_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_C_3_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_C_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_C_3_2() As String
            Get
                Return ResourceManager.GetString("TitleSht2_C_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_C_3_3() As String
            Get
                Return ResourceManager.GetString("TitleSht2_C_3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_CD() As String
            Get
                Return ResourceManager.GetString("TitleSht2_CD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F1_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F2_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F2_2() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F3_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F3_2() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F4() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F4_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F4_2() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F4_3() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F4_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F4_4() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F4_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F4_5() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F4_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F5_1() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F5_2() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F5_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F6() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht2_F7() As String
            Get
                Return ResourceManager.GetString("TitleSht2_F7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht3() As String
            Get
                Return ResourceManager.GetString("TitleSht3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht3_1() As String
            Get
                Return ResourceManager.GetString("TitleSht3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht3_2() As String
            Get
                Return ResourceManager.GetString("TitleSht3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht3_3() As String
            Get
                Return ResourceManager.GetString("TitleSht3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4() As String
            Get
                Return ResourceManager.GetString("TitleSht4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4_1() As String
            Get
                Return ResourceManager.GetString("TitleSht4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4_2() As String
            Get
                Return ResourceManager.GetString("TitleSht4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4_3() As String
            Get
                Return ResourceManager.GetString("TitleSht4_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4_4() As String
            Get
                Return ResourceManager.GetString("TitleSht4_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4_5() As String
            Get
                Return ResourceManager.GetString("TitleSht4_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht4_6() As String
            Get
                Return ResourceManager.GetString("TitleSht4_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_10_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_10_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_10_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_10_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_11_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_11_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_11_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_11_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_11_3() As String
            Get
                Return ResourceManager.GetString("TitleSht45_11_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_12() As String
            Get
                Return ResourceManager.GetString("TitleSht45_12", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_13() As String
            Get
                Return ResourceManager.GetString("TitleSht45_13", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_14() As String
            Get
                Return ResourceManager.GetString("TitleSht45_14", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_15() As String
            Get
                Return ResourceManager.GetString("TitleSht45_15", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_16() As String
            Get
                Return ResourceManager.GetString("TitleSht45_16", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_17() As String
            Get
                Return ResourceManager.GetString("TitleSht45_17", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_18() As String
            Get
                Return ResourceManager.GetString("TitleSht45_18", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_19() As String
            Get
                Return ResourceManager.GetString("TitleSht45_19", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_2_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_2_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_20() As String
            Get
                Return ResourceManager.GetString("TitleSht45_20", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_21() As String
            Get
                Return ResourceManager.GetString("TitleSht45_21", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_22() As String
            Get
                Return ResourceManager.GetString("TitleSht45_22", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_23() As String
            Get
                Return ResourceManager.GetString("TitleSht45_23", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_24() As String
            Get
                Return ResourceManager.GetString("TitleSht45_24", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_3_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_3_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_3_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_4_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_4_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_4_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_4_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_5_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_5_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_5_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_6_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_6_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_6_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_6_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_7() As String
            Get
                Return ResourceManager.GetString("TitleSht45_7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_8_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_8_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_8_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_8_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_9_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_9_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_9_2() As String
            Get
                Return ResourceManager.GetString("TitleSht45_9_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_9_3() As String
            Get
                Return ResourceManager.GetString("TitleSht45_9_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht45_C_1() As String
            Get
                Return ResourceManager.GetString("TitleSht45_C_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht5() As String
            Get
                Return ResourceManager.GetString("TitleSht5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht5_1() As String
            Get
                Return ResourceManager.GetString("TitleSht5_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht5_2() As String
            Get
                Return ResourceManager.GetString("TitleSht5_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht5_3() As String
            Get
                Return ResourceManager.GetString("TitleSht5_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht5_4() As String
            Get
                Return ResourceManager.GetString("TitleSht5_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6() As String
            Get
                Return ResourceManager.GetString("TitleSht6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_1() As String
            Get
                Return ResourceManager.GetString("TitleSht6_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_2() As String
            Get
                Return ResourceManager.GetString("TitleSht6_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_2_1() As String
            Get
                Return ResourceManager.GetString("TitleSht6_2_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_2_2() As String
            Get
                Return ResourceManager.GetString("TitleSht6_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_2_3() As String
            Get
                Return ResourceManager.GetString("TitleSht6_2_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_2_4() As String
            Get
                Return ResourceManager.GetString("TitleSht6_2_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_3() As String
            Get
                Return ResourceManager.GetString("TitleSht6_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht6_4() As String
            Get
                Return ResourceManager.GetString("TitleSht6_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht7_1() As String
            Get
                Return ResourceManager.GetString("TitleSht7_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht7_2() As String
            Get
                Return ResourceManager.GetString("TitleSht7_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht7_3() As String
            Get
                Return ResourceManager.GetString("TitleSht7_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht7_4() As String
            Get
                Return ResourceManager.GetString("TitleSht7_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht7_5() As String
            Get
                Return ResourceManager.GetString("TitleSht7_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht7_6() As String
            Get
                Return ResourceManager.GetString("TitleSht7_6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht89_1() As String
            Get
                Return ResourceManager.GetString("TitleSht89_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht89_2() As String
            Get
                Return ResourceManager.GetString("TitleSht89_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht89_3() As String
            Get
                Return ResourceManager.GetString("TitleSht89_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht89_4() As String
            Get
                Return ResourceManager.GetString("TitleSht89_4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property TitleSht89_5() As String
            Get
                Return ResourceManager.GetString("TitleSht89_5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Val_Error_1_1() As String
            Get
                Return ResourceManager.GetString("Val_Error_1_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Val_Error_1_2() As String
            Get
                Return ResourceManager.GetString("Val_Error_1_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  System.String 型のローカライズされた文字列を検索します。
        '''</summary>
        Friend ReadOnly Property Val_Error_1_3() As String
            Get
                Return ResourceManager.GetString("Val_Error_1_3", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
