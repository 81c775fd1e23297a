''' <summary>
''' Binds a form label to per-day calendar data or to a fixed guide text, and forwards its mouse
''' events to the calendar dialog form. NewClassDate wires a date cell: clicks and mouse moves pass
''' the stored index to MyCalendarDialogForm. NewClassFix wires a fixed label whose mouse move
''' writes its guide text to LBL_GUIDE. Hiduke, Yobi, Syuku and StsGuide hold values that the form
''' sets and reads. A single instance may carry both labels, since each uses its own WithEvents
''' field.
''' </summary>
Friend Class CalendarDialogEvent
    Friend WithEvents LabelDate As Label
    Friend WithEvents LabelFix As Label
    ''' <summary>
    ''' This index is the only value the date-label handlers pass to the form, so each date cell
    ''' must be given its own index.
    ''' </summary>
    Private g_lngIndex As Integer
    Private g_dteHiduke As Date
    Private g_lngYobi As Integer
    Private g_lngSyuku As Integer
    Private g_strGuide As String

    Friend Sub NewClassDate(ByVal objLabel As Label, ByVal lngIx As Integer)
        LabelDate = objLabel

        g_lngIndex = lngIx
    End Sub

    Private Sub LabelDate_Click(ByVal sender As Object,
                           ByVal e As EventArgs) Handles LabelDate.Click

        ' The form decides what the click does by using the index alone, so the label that raised
        ' the event (sender) is not needed.
        MyCalendarDialogForm.GP_ClickCalendar(g_lngIndex)

    End Sub

    Private Sub LabelDate_MouseMove(ByVal sender As Object,
                               ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelDate.MouseMove

        ' This fires on every mouse move over the label, not just once on entry.
        MyCalendarDialogForm.GP_ShowGuide(g_lngIndex)

    End Sub

    Friend Property Hiduke() As Date
        Get
            Hiduke = g_dteHiduke
        End Get
        Set(ByVal Value As Date)
            g_dteHiduke = Value
        End Set
    End Property

    Friend Property Yobi() As Integer
        Get
            Yobi = g_lngYobi
        End Get
        Set(ByVal Value As Integer)
            g_lngYobi = Value
        End Set
    End Property

    Friend Property Syuku() As Integer
        Get
            Syuku = g_lngSyuku
        End Get
        Set(ByVal Value As Integer)
            g_lngSyuku = Value
        End Set
    End Property

    Friend Property StsGuide() As String
        Get
            StsGuide = g_strGuide
        End Get
        Set(ByVal Value As String)
            g_strGuide = Value
        End Set
    End Property

    Friend Sub NewClassFix(ByVal objLabel As Label, ByVal strGuide As String)

        LabelFix = objLabel

        ' This writes the same field as StsGuide, so a later set of StsGuide changes the text
        ' shown by LabelFix.
        g_strGuide = strGuide

    End Sub

    Private Sub LabelFix_MouseMove(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelFix.MouseMove

        ' The guide label is written directly, and no other handler here ever clears it.
        MyCalendarDialogForm.LBL_GUIDE.Text = g_strGuide
    End Sub
End Class
