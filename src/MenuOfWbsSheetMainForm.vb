' Builds a menu form for the WBS sheet and places it inside the Excel window when a handle is
' known. The constructor records the form's starting size for the read-only Init properties,
' resets the width zoom base to 100 and keys the green background out as transparent. It then
' gives three named buttons their captions and wraps each one in its own event object, which is
' kept in the shared button-event collection.
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Friend Class MenuOfWbsSheetMainForm

    ''' <summary>
    ''' Width and height captured right after InitializeComponent, before any later resizing, so
    ''' they reflect the designer size.
    ''' </summary>
    Private myInitW As Integer
    Private myInitH As Integer
    ''' <summary>
    ''' Always 0 here; only exposed through InitGapH.
    ''' </summary>
    Private myInitGapH As Integer

    Friend ReadOnly Property InitW() As Integer
        Get
            Return myInitW
        End Get
    End Property

    Friend ReadOnly Property InitH() As Integer
        Get
            Return myInitH
        End Get
    End Property

    Friend ReadOnly Property InitGapH() As Integer
        Get
            Return myInitGapH
        End Get
    End Property

#Disable Warning IDE0051 ' 使われていないプライベートメンバーを削除
    Friend Sub New()
#Enable Warning IDE0051 ' 使われていないプライベートメンバーを削除

        '自動的に追加された呼び出し
        InitializeComponent()

        'ちらつき抑制
        DoubleBuffered = True

        'フォームサイズ記録
        myInitW = Me.Width
        myInitH = Me.Height

        myInitGapH = 0

        '画面設定のbase幅
        SharedCommonClass.PreFontZoomW = 100

        '親ウィンドウ設定
        If SharedCommonClass.ExcelWindowHandle <> IntPtr.Zero Then
            ' Making the Excel window the parent keeps the menu attached to it; with a zero handle
            ' the form stays a top-level window.
            SharedCommonClass.SetParent(Me.Handle, SharedCommonClass.ExcelWindowHandle)
        End If

        TopMost = True

        'Excelと同じ背景色を設定:MSO_THEME_COLOR_BACKGROUND_1への対処
        Dim myColor As System.Drawing.Color = System.Drawing.Color.Green
        Me.BackColor = myColor
        ' Any pixel painted this exact green becomes see-through, so the form background
        ' disappears.
        Me.TransparencyKey = myColor

        'フォームのコントロールに対する繰り返し処理
        For Each Ctl As Control In Me.Controls

            ' TypeName returns the exact runtime type name, so a control derived from Button would
            ' not match "Button" and would get no handler.
            Select Case TypeName(Ctl)

                Case "Button"

                    Select Case Ctl.Name
                        Case "Button1"
                            Button1.Text = My.Resources.Resources.ButtonWBS_1
                            ' Giving the border the key colour makes the button border transparent
                            ' too.
                            Button1.FlatAppearance.BorderColor = myColor

                            Dim ButtonOfSetWbs As New ButtonOfSetWbsEvent

                            ' The wrapper is handed the control before it is stored, so each
                            ' stored entry already points at its button; a button with any other
                            ' name gets no wrapper.
                            ButtonOfSetWbs.Control = Ctl

                            SharedCommonClass.ButtonEventCollection.Add(ButtonOfSetWbs)

                        Case "Button2"
                            Button2.Text = My.Resources.Resources.ButtonWBS_2
                            Button2.FlatAppearance.BorderColor = myColor

                            Dim ButtonOfSetActualData As New ButtonOfSetActualDataEvent

                            ButtonOfSetActualData.Control = Ctl

                            SharedCommonClass.ButtonEventCollection.Add(ButtonOfSetActualData)

                        Case "Button3"
                            Button3.Text = My.Resources.Resources.ButtonWBS_3
                            Button3.FlatAppearance.BorderColor = myColor

                            Dim ButtonOfResetActualData As New ButtonOfResetActualDataEvent

                            ButtonOfResetActualData.Control = Ctl

                            SharedCommonClass.ButtonEventCollection.Add(ButtonOfResetActualData)

                    End Select

            End Select

        Next


    End Sub

End Class
