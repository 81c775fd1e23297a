' ThisWorkbook.Designer.vb: the VSTO part of ThisWorkbook (constructor) and Globals.

Partial Public NotInheritable Class ThisWorkbook

    ''' <summary>
    ''' Created by the VSTO runtime with the host's factory and services.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "ThisWorkbook", "ThisWorkbook")
        Global.EVMtool_intl.Globals.Factory = factory
    End Sub

End Class

''' <summary>
''' Host items of the customization: the workbook and the factory that creates VSTO controls.
''' </summary>
Friend NotInheritable Partial Class Globals

    Private Shared _ThisWorkbook As ThisWorkbook
    Private Shared _Factory As Global.Microsoft.Office.Tools.Excel.Factory

    Private Sub New()
    End Sub

    Friend Shared Property ThisWorkbook() As ThisWorkbook
        Get
            Return _ThisWorkbook
        End Get
        Set(ByVal value As ThisWorkbook)
            _ThisWorkbook = value
        End Set
    End Property

    Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Excel.Factory
        Get
            Return _Factory
        End Get
        Set(ByVal value As Global.Microsoft.Office.Tools.Excel.Factory)
            _Factory = value
        End Set
    End Property

End Class
