' J01-J04: start-up, licence and trial, closing, menus that follow the sheet.
Imports NetOffice.ExcelApi.Enums

Public Class StartupTests

    <Fact>
    Public Sub J01_StartupPreparesTheSheets()
        Dim s = StartTrial()
        Try
            Assert.Equal("WBS", s.ActiveSheet.Name)
            Assert.Equal(XlSheetVisibility.xlSheetVeryHidden, Sheet(s, "EVM1").Visible)
            Assert.Equal(XlSheetVisibility.xlSheetVeryHidden, Sheet(s, "Holidays").Visible)
        Finally
            Finish(s)
        End Try
    End Sub

End Class
