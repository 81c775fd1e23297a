' Builds a transparent menu overlay docked into the Excel window that carries one button.
' Construction matches the other menu forms: it records the size and resets this form's shared
' zoom value to 100. For each control typed "Button", it restyles Button1 from resources and
' registers a ButtonOfInitializeEvent wrapping that control in the shared button collection.
Imports NetOffice.ExcelApi
Imports System.Runtime.InteropServices
Friend Class MenuOfBaseSheetForm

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

	Friend Sub New()
		InitializeComponent()
		Me.DoubleBuffered = True

		Dim reoBtn As ButtonOfInitializeEvent, myc As Control, tnm As String, tclr As Color = Color.Green
		Me.myInitW = Me.Width
		Me.myInitH = Me.Height
		Me.myInitGapH = 0

		SharedCommonClass.PreFontZoomB = 100

		' With no known Excel handle, the form stays a top-level window.
		If (SharedCommonClass.ExcelWindowHandle <> IntPtr.Zero) Then
			SharedCommonClass.SetParent(Me.Handle, SharedCommonClass.ExcelWindowHandle)
		End If

		Me.TopMost = True
		Me.BackColor = tclr
		Me.TransparencyKey = tclr
		Dim tf As String

		For Each myc In Me.Controls
			tnm = TypeName(myc)
			Select Case tnm
				' The font family is kept, but the size becomes 11 and the style bold. The border
				' takes the transparency-key green, so the border is rendered invisible. The
				' wrapper receives the matched control myc, while the styling targets Button1.
				Case "Button"
					Me.Button1.Text = My.Resources.ButtonBase_1
					tf = Me.Button1.Font.Name
					Me.Button1.Font = New System.Drawing.Font(tf, 11, FontStyle.Bold)
					Me.Button1.FlatAppearance.BorderColor = tclr
					reoBtn = New ButtonOfInitializeEvent With {
						.Control = myc
					}
					SharedCommonClass.ButtonEventCollection.Add(reoBtn)
			End Select
		Next

	End Sub

End Class
