' Builds and stores the data-entry spreadsheet for the calculation wizard. InsertNewRecords opens
' an Access connection on the given database and hands it, with the sheet path, to
' Calculate.InsertNewRecords. FillDESheetData copies the data-entry file to a temporary path and
' opens it in the shared Excel instance. It then writes header labels, the sector, class,
' indicator and unit names with their GUIDs in column 12, the data rows from row 11 and a subgroup
' GUID per row. Finally it docks the Excel window in the panel for the current wizard type and
' saves. It reads form state set elsewhere (msDEFile, msTempDEFile, msDataArray, moDESheetInfo,
' meWizardType) and leaves the last data row in miCtrFillTo.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibSdmx
Imports GaltaRio.Lib.DI_LibSdmx.Writer

Imports System.IO

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices


Imports Microsoft.Office.Interop

'Sections of code here are shared with frmDECalculationsWizard

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Spreadsheet functions "
    ' Writes the data-entry sheet's indicator, unit, subgroup, classification and data rows into
    ' the output database.
    Private Sub InsertNewRecords(ByVal desFile As String, ByVal databaseFile As String, ByVal password As String)
        ' The Using block disposes the connection even when the insert throws; only the file and
        ' password vary, the other connection arguments are empty.
        Using oDatabase As New DIConnection(DIServerType.MSAccess, "", "", databaseFile, "", password)
            Calculate.InsertNewRecords(desFile, oDatabase)
        End Using
    End Sub

    ''' <summary>
    ''' Marked obsolete, so code that references it gets a warning.
    ''' </summary>
    <Obsolete()> _
    Private Sub FillDESheetData()
        'Shared with frmDECalculationsWizard.FillDESheetData()
        '... it feeds Excel with all the calculation information...

        'Fill and activate spreadsheet
        Dim bExist As Boolean = File.Exists(msDEFile)

        ' When the source file is missing nothing is copied, and the Open below works on whatever
        ' already sits at the temporary path.
        If bExist Then
            File.Copy(msDEFile, msTempDEFile, True)
        End If


        ' Opening makes this the active workbook, which the next line relies on.
        goExcel.ExcelApp.Workbooks.Open(msTempDEFile)

        Dim oCurBook As Object = goExcel.ExcelApp.ActiveWorkbook

        Dim oCurWorksheet As Object = oCurBook.Sheets(1)
        oCurWorksheet.Name = msLangugeString.DATA

        'Get last row index
        Dim iTemp As Integer = 11 + msDataArray.GetLength(0) - 1
        ' Although named for a column, this is the last data row: with 5 rows in msDataArray it is
        ' 11 + 5 - 1 = 15.
        Dim iSubgroupLastColIndex As Integer = iTemp

        'Fill data
        'First for info
        With oCurWorksheet
            .Cells(1, 1) = msLangugeString.GALTARIO_DATA_ENTRY_SPREADSHEET
            .Cells(3, 1) = msClassification(miClassificationIndex)
            .Cells(4, 1) = msLangugeString.IC_CLASS
            .Cells(5, 1) = msLangugeString.INDICATOR
            .Cells(7, 1) = msLangugeString.UNIT
            .Cells(7, 7) = msLangugeString.DECIMALPLACES
            .Cells(9, 1) = msLangugeString.TIME
            .Cells(9, 2) = msLangugeString.AREAID
            .Cells(9, 3) = msLangugeString.AREANAME
            .Cells(9, 4) = msLangugeString.DATAVALUE
            .Cells(9, 5) = msLangugeString.SUBGROUP
            .Cells(9, 6) = msLangugeString.SOURCE
            .Cells(9, 7) = msLangugeString.FOOTNOTES
            .Cells(9, 8) = msLangugeString.DENOMINATOR
            .Cells(9, 12) = "" 'padding for addition of IndicatorGUID at Item Level 1

            .Cells(3, 2) = moDESheetInfo.SectorName
            .Cells(3, 12) = moDESheetInfo.SectorGUID

            .Cells(4, 2) = moDESheetInfo.ClassName
            .Cells(4, 12) = moDESheetInfo.ClassGUID

            .Cells(5, 2) = moDESheetInfo.Indicator
            .Cells(5, 12) = moDESheetInfo.IndicatorGUID

            .Cells(7, 2) = moDESheetInfo.Unit
            .Cells(7, 12) = moDESheetInfo.UnitGUID


            .Cells(7, 8) = moDESheetInfo.Decimals
            ' One Range write fills rows 11 to the last row, columns 1 to 6, from the
            ' two-dimensional array.
            .Application.Range(.Cells(11, 1), .Cells(iSubgroupLastColIndex, 6)).Value = msDataArray

            ' Kept on the form so the subgroup pass and the formatting below span the same rows.
            miCtrFillTo = iSubgroupLastColIndex

            '... re-use existing Subgroup GUIDs...
            If ((meWizardType = WizardType.HundredMinus) Or _
                (meWizardType = WizardType.SubTotal) Or _
                (meWizardType = WizardType.TransformUnit)) And _
                (moDESheetInfo.SubgroupGUID.Length > 1) Then 'Additional condition for Bug-324

                'Find out there are more subgroups than 1.
                '... can't reference subgroups after we have gone off and cleared the DB...
                Dim strTempSubgroup As String
                Dim iRowIndex As Integer
                For iRowIndex = 11 To miCtrFillTo
                    ' Column 5 holds the subgroup text taken from the data array.
                    strTempSubgroup = .Cells(iRowIndex, 5).value
                    ' Empty cells are skipped; for the rest, the text is looked up in
                    ' moDESheetInfo.Subgroup and the GUID at the same index goes to column 12.
                    If Not IsNothing(strTempSubgroup) Then
                        'Write the GUID to the required row.
                        .Cells(iRowIndex, 12) = moDESheetInfo.SubgroupGUID(Array.IndexOf(moDESheetInfo.Subgroup, strTempSubgroup))

                    End If

                Next iRowIndex
            Else
                ' For the other wizard types, or a single subgroup GUID, every data row gets the
                ' first subgroup GUID.
                .Application.Range(.Cells(11, 12), .Cells(miCtrFillTo, 12)).Value = moDESheetInfo.SubgroupGUID(0) 'Fill the Subgroup with GUID to remain compatible.
            End If

            ' The font comes from the user's language preference and is applied only to the data
            ' block.
            .Application.Range(.Cells(11, 1), .Cells(miCtrFillTo, 6)).Font.Name = goUserPreference.Language.FontName
            .Application.Range(.Cells(11, 1), .Cells(miCtrFillTo, 6)).Font.Size = CSng(goUserPreference.Language.FontSize)
            .Application.Range(.Cells(3, 1), .Cells(miCtrFillTo, 6)).Columns.AutoFit()

        End With


        'Activate Worksheet
        oCurBook.Sheets(1).Cells(1, 1).Activate()

        'Move Excel window to Panel
        Select Case meWizardType
            ' Each listed wizard type has its own panel; other types, such as HundredMinus and
            ' TransformUnit, leave the Excel window where it is.
            Case WizardType.CombineSubgroups
                goExcel.SetParent(pnl1_5.Handle.ToInt32)
                goExcel.SetAppSize(pnl1_5, False, True)

            Case WizardType.DivideSubgroup
                goExcel.SetParent(pnl2_4.Handle.ToInt32)
                goExcel.SetAppSize(pnl2_4, False, True)

            Case WizardType.CompositeIndex
                goExcel.SetParent(pnl3_5.Handle.ToInt32)
                goExcel.SetAppSize(pnl3_5, False, True)

            Case WizardType.SubTotal
                goExcel.SetParent(pnl4_4.Handle.ToInt32)
                goExcel.SetAppSize(pnl4_4, False, True)

            Case WizardType.TransformData
                goExcel.SetParent(pnl5_5.Handle.ToInt32)
                goExcel.SetAppSize(pnl5_5, False, True)

            Case WizardType.UserDefinedFormula
                goExcel.SetParent(pnl6_4.Handle.ToInt32)
                goExcel.SetAppSize(pnl6_4, False, True)

        End Select

        ' Excel is shown only after the sheet is filled and placed.
        goExcel.ExcelApp.Visible = True

        ' This saves the temporary copy that was opened, not msDEFile.
        DirectCast(goExcel.ExcelApp.ActiveWorkbook, Microsoft.Office.Interop.Excel.Workbook).Save()

        ' Drops the local references to the workbook and sheet.
        oCurWorksheet = Nothing
        oCurBook = Nothing


    End Sub

#End Region

End Class
