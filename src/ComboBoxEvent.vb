' Hooks a combo box so that committing a choice hides or shows record rows on a worksheet at the
' chosen level. The selected index is the level, and the control's name picks the first row, the
' row step and the cursor column. WbsDisplayLevel unprotects the sheet if needed, hides the record
' rows, shows the record groups that pass a per-level filter, stores the level in a cell and
' protects the sheet again. The Control property must be set before any event or LI access,
' because both depend on the stored control.
Imports NetOffice.ExcelApi.Enums
Imports Microsoft.Office.Tools
Imports NetOffice.ExcelApi

Class ComboBoxEvent
    Private WithEvents MenuComboBox As ComboBox
    Private myCtrl As Control
    Private mySHNM, myRNG As String

    ''' <summary>
    ''' Stores one object twice: the WithEvents field wires the commit handler, and myCtrl supplies
    ''' the Name that NM returns.
    ''' </summary>
    Friend WriteOnly Property Control() As Control
        Set(ByVal value As Control)
            Me.MenuComboBox = value
            myCtrl = value
        End Set
    End Property
    Friend ReadOnly Property NM As String
        Get
            NM = myCtrl.Name
        End Get
    End Property
    Friend Property SHNM As String
        Get
            SHNM = mySHNM
        End Get
        Set(ByVal Value As String)
            mySHNM = Value
        End Set
    End Property

    Friend Property RNG As String
        Get
            RNG = myRNG
        End Get
        Set(ByVal Value As String)
            myRNG = Value
        End Set
    End Property
    Friend Property LI As Integer
        Get
            ' Reads SelectedIndex directly, so it is -1 when nothing is selected.
            LI = MenuComboBox.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            MenuComboBox.SelectedIndex = value
        End Set
    End Property
    Private Sub MenuComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuComboBox.SelectionChangeCommitted
        ' Leaves the sheet untouched when CheckIfCellEdited returns true.
        If CheckIfCellEdited() Then Exit Sub
        Dim slctCurSheet As Worksheet
        slctCurSheet = MyBook.ActiveSheet
        Dim CurSheetName As String
        CurSheetName = slctCurSheet.Name ' Name of Active Sheet
        Dim menuLvl As Integer
        menuLvl = LI
        Dim selectedRow, lvlStep, curRow, lvlCol As Integer
        Dim myFrm As Form
        ' Any other control name leaves the start row, step and column at 0.
        Select Case NM
            Case ComboBoxWbs
                selectedRow = WbsRowSt
                lvlStep = StepNo
                curRow = WbsRowSt
                lvlCol = WbsTask
            Case ComboBoxAnl
                selectedRow = AnlRowSt
                lvlStep = 1
                curRow = AnlRowSt
                lvlCol = 4
            Case Else
        End Select
        Call WbsDisplayLevel(CurSheetName, menuLvl, selectedRow, lvlStep)
        ' Fetches the sheet again by name and puts the cursor on the first record row in the level
        ' column.
        slctCurSheet = MyBook.Sheets(CurSheetName)
        slctCurSheet.Cells(curRow, lvlCol).Select()
        slctCurSheet.Dispose()
        'get Form object of mouse clicked
        myFrm = CType(sender, Control).FindForm()
        'clear activecontrol --> use Mouse Focus by VBA
        If sender Is myFrm.ActiveControl Then myFrm.ActiveControl = Nothing
    End Sub
    Private Sub WbsDisplayLevel(ByVal sheetName As String, ByVal levelno As Integer, ByVal currow As Integer, ByVal curstp As Integer)
        Dim curSht, wbsSht As Worksheet
        ' Exits before any protection change when the band between WbsRowSt and WbsRowEd holds at
        ' most one record group, e.g. start 10, step 3, end 12.
        If WbsRowSt + StepNo > WbsRowEd Then Exit Sub
        curSht = MyBook.Sheets(sheetName)
        wbsSht = MyBook.Sheets(WbsSheet)
        Dim chk As Boolean : Dim idx, ii, recmax, endRow, curDispRow As Integer
        Dim today As Date
        chk = curSht.ProtectContents
        If chk = True Then UnProtectSheet(sheetName)
        idx = levelno
        ' Adds 2 to every non-zero level on other sheets, so they always reach Case Else; level 1
        ' there becomes idx 3 and shows records whose WbsLevel is at most 1.
        If sheetName <> WbsSheet And levelno > 0 Then idx = idx + 2
        today = Date.Today
        ' Counts record groups: rows 10 to 39 with step 3 give 10 records, so endRow is currow +
        ' curstp*10 - 1.
        recmax = (WbsRowEd - WbsRowSt + 1) / StepNo
        endRow = currow + curstp * recmax - 1
        With curSht
            Select Case idx
                Case Is = 0
                    .Rows.Hidden = False
                ' Shows groups whose number reads "ERROR", that lack a start or end date, or whose
                ' WbsWl value converts to 0.
                Case Is = 1
                    .Range(.Rows(WbsRowSt), .Rows(WbsRowEd)).Hidden = True
                    For ii = WbsRowSt To WbsRowEd Step StepNo
                        If CStr(.Cells(ii, WbsNo).Value) = "ERROR" Then GoTo TSShow
                        If Not IsDate(.Cells(ii, WbsSt).Value) Then GoTo TSShow
                        If Not IsDate(.Cells(ii, WbsEd).Value) Then GoTo TSShow
                        If CDbl(.Cells(ii, WbsWl).Value) = 0 Then GoTo TSShow
                        Continue For
TSShow:
                        .Range(.Rows(ii), .Rows(ii + StepNo - 1)).Hidden = False
                    Next ii
                ' Row ii+1 holds a second date pair; a group also shows when its second end date
                ' is after today, or when either start date is not after today if that end date is
                ' missing.
                Case Is = 2
                    .Range(.Rows(WbsRowSt), .Rows(WbsRowEd)).Hidden = True
                    For ii = WbsRowSt To WbsRowEd Step StepNo
                        If CStr(.Cells(ii, WbsNo).Value) = "ERROR" Then GoTo TWShow
                        If Not IsDate(.Cells(ii, WbsSt).Value) Then GoTo TWShow
                        If Not IsDate(.Cells(ii, WbsEd).Value) Then GoTo TWShow
                        If IsDate(.Cells(ii + 1, WbsEd).Value) Then
                            If CDate(.Cells(ii + 1, WbsEd).Value) > today Then GoTo TWShow
                        Else
                            If Not IsDate(.Cells(ii + 1, WbsSt).Value) Then
                                If Not (CDate(.Cells(ii, WbsSt).Value) > today) Then GoTo TWShow
                            Else
                                If Not (CDate(.Cells(ii + 1, WbsSt).Value) > today) _
                                OrElse Not (CDate(.Cells(ii, WbsSt).Value) > today) Then GoTo TWShow
                            End If
                        End If
                        Continue For
TWShow:
                        .Range(.Rows(ii), .Rows(ii + StepNo - 1)).Hidden = False
                    Next ii
                ' Maps the n-th WBS record to the n-th band of curstp rows from currow; with
                ' currow 5 and step 1, the third record controls row 7.
                Case Else
                    .Range(.Rows(currow), .Rows(endRow)).Hidden = True
                    curDispRow = 0
                    For ii = WbsRowSt To WbsRowEd Step StepNo
                        curDispRow = curDispRow + 1
                        If CInt(wbsSht.Cells(ii, WbsLevel).Value) <= idx - 2 Then
                            .Range(.Rows(currow + curstp * (curDispRow - 1)), .Rows(currow + curstp * curDispRow - 1)).Hidden = False
                        End If
                    Next ii
            End Select
        End With
        ' Stores the level as selected, not the shifted idx.
        If sheetName = WbsSheet Then
            wbsSht.Range("G6").Value = levelno
        Else
            curSht.Range("D6").Value = levelno
        End If
        wbsSht.Dispose() : curSht.Dispose()
        ' Protects the sheet again only if it was protected on entry.
        If chk Then ProtectSheet(sheetName)
    End Sub
End Class
