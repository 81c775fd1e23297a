' Stand-in for the VSTO runtime's Microsoft.Office.Tools.Excel.WorkbookBase (the base class of a
' document-level customization's ThisWorkbook) and Microsoft.Office.Tools.Excel.Factory.
Namespace Microsoft.Office.Tools.Excel

    Public MustInherit Class WorkbookBase
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly services As System.IServiceProvider

        Public Event Startup As System.EventHandler
        Public Event BeforeClose As Global.Microsoft.Office.Interop.Excel.WorkbookEvents_BeforeCloseEventHandler
        Public Event SheetActivate As Global.Microsoft.Office.Interop.Excel.WorkbookEvents_SheetActivateEventHandler
        Public Event SheetChange As Global.Microsoft.Office.Interop.Excel.WorkbookEvents_SheetChangeEventHandler
        Public Event SheetBeforeDoubleClick As Global.Microsoft.Office.Interop.Excel.WorkbookEvents_SheetBeforeDoubleClickEventHandler
        Public Event SheetBeforeRightClick As Global.Microsoft.Office.Interop.Excel.WorkbookEvents_SheetBeforeRightClickEventHandler

        ''' <summary>
        ''' Only the service provider is kept; factory, primaryCookie and identifier are ignored.
        ''' </summary>
        Protected Sub New(factory As Factory, serviceProvider As System.IServiceProvider, primaryCookie As String, identifier As String)
            services = serviceProvider
        End Sub

        Public ReadOnly Property Application As Global.Microsoft.Office.Interop.Excel.Application
            Get
                Return GetHostItem(Of Global.Microsoft.Office.Interop.Excel.Application)(GetType(Global.Microsoft.Office.Interop.Excel.Application), "Application")
            End Get
        End Property

        ''' <summary>
        ''' primaryCookie is ignored here and the item is found by type alone, so a type the
        ''' provider does not serve gives Nothing.
        ''' </summary>
        Protected Function GetHostItem(Of T)(primaryType As System.Type, primaryCookie As String) As T
            Return CType(services.GetService(primaryType), T)
        End Function

        ' The host keeps no VSTO data cache.
        Public ReadOnly Property DataHost As Global.Microsoft.Office.Tools.ICachedDataProvider
            Get
                Return Nothing
            End Get
        End Property

        ' The workbook's own Saved flag.
        Public Property Saved As Boolean
            Get
                Return Book.Saved
            End Get
            Set(value As Boolean)
                Book.Saved = value
            End Set
        End Property

        Private ReadOnly Property Book As Global.NetOffice.ExcelApi.Workbook
            Get
                Return CType(services.GetService(GetType(Global.NetOffice.ExcelApi.Workbook)), Global.NetOffice.ExcelApi.Workbook)
            End Get
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
            OnStartup()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, System.EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Empty, and the class has no Shutdown event, unlike VSTO, where OnShutdown raises
        ''' Shutdown to the customization.
        ''' </summary>
        Protected Overridable Sub OnShutdown()
        End Sub

        ' The host raises the workbook events through these.
        Friend Sub RaiseSheetActivate(sh As Object)
            RaiseEvent SheetActivate(sh)
        End Sub

        Friend Sub RaiseSheetChange(sh As Object, target As Global.Microsoft.Office.Interop.Excel.Range)
            RaiseEvent SheetChange(sh, target)
        End Sub

        Friend Function RaiseSheetBeforeDoubleClick(sh As Object, target As Global.Microsoft.Office.Interop.Excel.Range) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent SheetBeforeDoubleClick(sh, target, cancel)
            Return cancel
        End Function

        Friend Function RaiseSheetBeforeRightClick(sh As Object, target As Global.Microsoft.Office.Interop.Excel.Range) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent SheetBeforeRightClick(sh, target, cancel)
            Return cancel
        End Function

        Friend Function RaiseBeforeClose() As Boolean
            Dim cancel As Boolean = False
            RaiseEvent BeforeClose(cancel)
            Return cancel
        End Function

    End Class

    ' Creates the host controls of a document-level customization; only the actions pane is used.
    Public NotInheritable Class Factory

        Friend Sub New()
        End Sub

        Public Function CreateActionsPane(serviceProvider As System.IServiceProvider, hostItemProvider As Global.Microsoft.Office.Tools.IHostItemProvider,
                                          primaryCookie As String, identifier As String, containerComponent As Object) As Global.Microsoft.Office.Tools.ActionsPane
            Return New Global.Microsoft.Office.Tools.ActionsPane()
        End Function

    End Class

End Namespace
