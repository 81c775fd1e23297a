' Stand-in for the VSTO runtime types of Microsoft.Office.Tools (ActionsPane, ICachedDataProvider,
' IHostItemProvider) and Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute.
Namespace Microsoft.Office.Tools

    ' The actions pane of the document; this host has no task pane, so it holds nothing.
    Public Class ActionsPane
        Implements System.ComponentModel.ISupportInitialize, System.IDisposable

        Friend Sub New()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub

    End Class

    Public Interface ICachedDataProvider
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface

    Public Interface IHostItemProvider
    End Interface

End Namespace

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ' Marks the class the host creates when the document opens (order 0 is the workbook class).
    <System.AttributeUsage(System.AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits System.Attribute

        Public Sub New(order As Integer)
            Me.Order = order
        End Sub

        Public ReadOnly Property Order As Integer

    End Class

End Namespace
