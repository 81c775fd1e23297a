' Builds a transparent menu overlay for the first EVM sheet, docked into the Excel window.
' Construction makes sure cell D6 of that sheet holds a number, writing 0 under a temporary
' unprotect when it does not. It then binds each combo box to that sheet's D6 through a
' ComboBoxEvent kept in the shared combo collection. Unlike the analysis form, it neither reads D6
' into a selection nor fills the list here. Its combo box items are owner-drawn with centered
' text.
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports System.Runtime.InteropServices
Friend Class MenuOfEvmSheet1Form

    Private myInitW As Integer
    Private myInitH As Integer
    Private myInitGapH As Integer

    Friend ReadOnly Property InitW As Integer
        Get
            Return Me.myInitW
        End Get
    End Property

    Friend ReadOnly Property InitH As Integer
        Get
            Return Me.myInitH
        End Get
    End Property

    Friend ReadOnly Property InitGapH As Integer
        Get
            Return Me.myInitGapH
        End Get
    End Property

    ''' <summary>
    ''' The form size is recorded before any change, and the gap height starts at 0.
    ''' </summary>
    Friend Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True

		Dim wsB As Worksheet, wsI As Worksheet, shnm As String, reoCbo As ComboBoxEvent, myc As Control, tnm As String
		Dim tclr As Color = Color.Green
		Me.myInitW = Me.Width
		Me.myInitH = Me.Height
		Me.myInitGapH = 0
		' This form's shared zoom value is reset to 100 on every construction.
		SharedCommonClass.PreFontZoom1 = 100

		' The form is reparented into Excel only when a nonzero window handle is available.
		If (SharedCommonClass.ExcelWindowHandle <> IntPtr.Zero) Then
			SharedCommonClass.SetParent(Me.Handle, SharedCommonClass.ExcelWindowHandle)
		End If

		Me.TopMost = True
		' Background and transparency key share one colour, which hides the form body.
		Me.BackColor = tclr
		Me.TransparencyKey = tclr

		shnm = SharedCommonClass.EvmSheet1
		wsB = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.BaseSheet), Worksheet)
		wsI = CType(SharedCommonClass.MyBook.Sheets(shnm), Worksheet)
		' swcR is never assigned, so it keeps the Integer default of 0. A numeric D6 is left
		' untouched, while a blank or text value is overwritten with 0.
		Dim swcR As Integer
		If IsNumeric(wsI.Range("D6").Value) = True Then
		Else
			SharedCommonClass.UnProtectSheet(shnm)
			wsI.Range("D6").Value = swcR
			SharedCommonClass.ProtectSheet(shnm)
		End If

		wsB.Dispose()
		wsI.Dispose()

		' Each control whose type name is "ComboBox" is linked to D6 on this sheet.
		For Each myc In Me.Controls
            tnm = TypeName(myc)
            Select Case tnm
                Case "ComboBox"
					reoCbo = New ComboBoxEvent With {
					.Control = myc, .SHNM = shnm, .RNG = "D6"
					}
					SharedCommonClass.ComboEventCollection.Add(reoCbo)
            End Select
        Next
    End Sub
	''' <summary>
	''' Items with index -1 are skipped. Text is centered by offsetting half the spare width and
	''' height, e.g. a height of 20 with text height 14 gives top + 3.
	''' </summary>
	Private Sub ComboBoxEvm1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ComboBoxEvm1.DrawItem
		If e.Index >= 0 Then
			'アイテムの背景を描画する
			e.DrawBackground()
			'文字列を取得する
			Dim txt As String = Me.ComboBoxEvm1.Items(e.Index).ToString()
			'文字列を描画するのに必要な大きさを計算する
			Dim sizeTxt As SizeF = e.Graphics.MeasureString(txt, e.Font)
			'中央に描画するP
			Dim pointX As Single = e.Bounds.Left + (e.Bounds.Width - sizeTxt.Width) / 2
			Dim pointY As Single = e.Bounds.Top + (e.Bounds.Height - sizeTxt.Height) / 2
			'文字列を描画する
			e.Graphics.DrawString(txt, e.Font, System.Drawing.Brushes.Black, pointX, pointY, System.Drawing.StringFormat.GenericDefault)
			'フォーカスを示す四角を描画する
			e.DrawFocusRectangle()
		End If
	End Sub
End Class
