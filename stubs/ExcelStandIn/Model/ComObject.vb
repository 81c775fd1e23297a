' Stand-in for NetOffice.ICOMObject and NetOffice.COMObject (the base of every NetOffice wrapper):
' no COM proxy stands behind a stand-in object, so Dispose has nothing to release.
Namespace NetOffice

    Public Interface ICOMObject
        Inherits IDisposable
    End Interface

    Public Class COMObject
        Implements ICOMObject

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
