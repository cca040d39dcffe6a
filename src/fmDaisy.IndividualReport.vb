' Builds a per-ID Excel report from a master workbook. It prompts for an ID, copies the master and
' a report template, and opens each copy in its own Excel instance. Every master row whose first
' column matches the ID is copied into the template's Data and ChartTable sheets, and the first
' matching personal-details row fills the header. Data is then scanned for minimum, maximum, first
' and latest values, and the latest BMI is banded under one of two schemes chosen by IsWHO. At the
' end the master copy is deleted and the filled template stays; on any exception both Excel
' instances are quit without prompts.
Option Strict Off
Option Explicit On
Partial Public Class fmDaisy
	Inherits System.Windows.Forms.Form
	Private Sub bnIndividual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnIndividual.Click
        ' Declared outside the Try so the Catch block can quit whichever Excel instances had
        ' already been started.
        Dim excel1, excel2 As Object
		Try
            Dim strID As String
            strID = InputBox("Enter the ID no.:", "Report Generation")
            ' A cancelled or empty prompt returns an empty string, so nothing is generated.
            If strID.Length > 0 Then
                ' Matching at the All and Personal Particulars sheets compares against this
                ' upper-cased form, so IDs stored in lower case there would not match.
                strID = strID.ToUpper
                Dim filepath As String
                Dim templatereport As String
                Dim intStart As Integer
                Dim row As Integer
                Dim col As Integer
                Dim recordCount As Integer
                Dim lastHeight As Single
                Dim lastWeight As Single
                Dim bmi As Single
                ' intStart counts matched records and is also the write offset: the k-th match
                ' (from 0) goes to Data row k+2 and ChartTable column k+1.
                intStart = 0
                filepath = My.Application.Info.DirectoryPath & "\" & "Pre Report.xls"
                ' DateString makes the name unique per ID per day; a second run on the same day
                ' deletes and replaces that day's report.
                templatereport = My.Application.Info.DirectoryPath & "\" & strID & " Report " & DateString & ".xls"
                ' Leftover copies are removed first because File.Copy without the overwrite flag
                ' throws when the destination exists.
                If System.IO.File.Exists(filepath) = True Then
                    System.IO.File.Delete(filepath)
                End If
                If System.IO.File.Exists(templatereport) = True Then
                    System.IO.File.Delete(templatereport)
                End If
                System.IO.File.Copy(My.Application.Info.DirectoryPath & "\" & "Full.xls", filepath)
                System.IO.File.Copy(My.Application.Info.DirectoryPath & "\Templates\" & "Report.xls", templatereport)
                ' One Excel instance per workbook, so Workbooks(1) in each instance refers to its
                ' own file when saving and closing.
                excel1 = CreateObject("Excel.Application")
                excel2 = CreateObject("Excel.Application")
                excel1.Workbooks.Open(filepath)
                excel2.Workbooks.Open(templatereport)
                ' The row count comes from sheet 1's used range while the cells are read by the
                ' name All, so sheet 1 must be All; row 1 is treated as a header.
                recordCount = excel1.worksheets(1).usedrange.rows.count
                For row = 2 To recordCount
                    If excel1.Worksheets("All").Cells(row, 1).value = strID Then
                        col = 1
                        ' Copies columns 1 to 9. Columns 2 and 3 pass through CSng, so non-numeric
                        ' text there raises an error that lands in the Catch. Column 3 also fills
                        ' ChartTable row 2 and column 8 fills row 1. Example: the third match
                        ' writes Data row 4 and ChartTable column 3.
                        Do
                            If col = 2 Or col = 3 Then
                                excel2.Worksheets("Data").Cells(intStart + 2, col) = CSng(excel1.Worksheets("All").Cells(row, col).value)
                            Else
                                excel2.Worksheets("Data").Cells(intStart + 2, col) = excel1.Worksheets("All").Cells(row, col).value
                            End If
                            If col = 3 Then
                                excel2.Worksheets("ChartTable").Cells(2, intStart + 1) = CSng(excel1.Worksheets("All").Cells(row, col).value)
                            End If
                            If col = 8 Then
                                excel2.Worksheets("ChartTable").Cells(1, intStart + 1) = excel1.Worksheets("All").Cells(row, col).value
                            End If
                            col = col + 1
                        Loop Until col > 9
                        intStart = intStart + 1
                    End If
                Next row
                ' Only the first row whose column 2 holds the ID is used, because of Exit For;
                ' with no match the header cells stay as in the template.
                recordCount = excel1.worksheets(2).usedrange.rows.count
                For row = 2 To recordCount
                    If excel1.Worksheets("Personal Particulars").Cells(row, 2).value = strID Then
                        excel2.Worksheets("Report").Cells(1, 2) = excel1.Worksheets("Personal Particulars").Cells(row, 3).value
                        excel2.Worksheets("Report").Cells(2, 2) = excel1.Worksheets("Personal Particulars").Cells(row, 1).value
                        excel2.Worksheets("Report").Cells(3, 2) = strID
                        ' Age in whole years: one less while this year's birthday is still ahead.
                        Dim born As Date = CType(excel1.Worksheets("Personal Particulars").Cells(row, 4).value, Date)
                        ' Example: born in August, run in March 24 calendar years later, the
                        ' birthday is still ahead, so 24 − 1 = 23.
                        excel2.Worksheets("Report").Cells(4, 2) = Now.Year - born.Year - If(born.AddYears(Now.Year - born.Year) > Now.Date, 1, 0)
                        Exit For
                    End If
                Next row
                ' The sentinels 0 and 1000 are what the report shows if no record matched, since
                ' the loop below then does not run.
                Dim maxHeight As Single = 0
                Dim maxWeight As Single = 0
                Dim maxBMI As Single = 0
                Dim minHeight As Single = 1000
                Dim minWeight As Single = 1000
                Dim minBMI As Single = 1000
                For row = 1 To intStart
                    ' Data rows 2 to intStart+1 are scanned; column 4 was copied without
                    ' conversion, so its comparisons use the raw cell values.
                    If minHeight > excel2.Worksheets("Data").Cells(row + 1, 2).value Then minHeight = CSng(excel2.Worksheets("Data").Cells(row + 1, 2).value)
                    If excel2.Worksheets("Data").Cells(row + 1, 2).value > maxHeight Then maxHeight = CSng(excel2.Worksheets("Data").Cells(row + 1, 2).value)
                    If minWeight > excel2.Worksheets("Data").Cells(row + 1, 3).value Then minWeight = CSng(excel2.Worksheets("Data").Cells(row + 1, 3).value)
                    If excel2.Worksheets("Data").Cells(row + 1, 3).value > maxWeight Then maxWeight = CSng(excel2.Worksheets("Data").Cells(row + 1, 3).value)
                    If minBMI > excel2.Worksheets("Data").Cells(row + 1, 4).value Then minBMI = CSng(excel2.Worksheets("Data").Cells(row + 1, 4).value)
                    If excel2.Worksheets("Data").Cells(row + 1, 4).value > maxBMI Then maxBMI = CSng(excel2.Worksheets("Data").Cells(row + 1, 4).value)
                Next row
                ' The letters in these formats are not numeric specifiers and print as text, e.g.
                ' 1.6 becomes "1.60m" and 65 becomes "65.0kg".
                excel2.Worksheets("Report").Cells(6, 2) = maxHeight.ToString("0.00m")
                excel2.Worksheets("Report").Cells(6, 4) = minHeight.ToString("0.00m")
                excel2.Worksheets("Report").Cells(7, 2) = maxWeight.ToString("0.0kg")
                excel2.Worksheets("Report").Cells(7, 4) = minWeight.ToString("0.0kg")
                excel2.Worksheets("Report").Cells(8, 2) = maxBMI.ToString("0.00")
                excel2.Worksheets("Report").Cells(8, 4) = minBMI.ToString("0.00")
                ' The latest values come from the last Data row written, i.e. the last match in
                ' the All sheet's row order; row 2 holds the first match.
                lastHeight = CSng(excel2.Worksheets("Data").Cells(intStart + 1, 2).value)
                lastWeight = CSng(excel2.Worksheets("Data").Cells(intStart + 1, 3).value)
                bmi = CSng(excel2.Worksheets("Data").Cells(intStart + 1, 4).value)
                excel2.Worksheets("Report").Cells(10, 2) = lastHeight.ToString("0.00m")
                excel2.Worksheets("Report").Cells(11, 2) = lastWeight.ToString("0.0kg")
                excel2.Worksheets("Report").Cells(12, 2) = bmi.ToString("0.00")
                ' Columns 4 of rows 10 to 12 show the first recorded values, beside the latest
                ' ones in column 2.
                excel2.Worksheets("Report").Cells(10, 4) = FormatNumber(excel2.Worksheets("Data").Cells(2, 2).value, 2) & "m"
                excel2.Worksheets("Report").Cells(11, 4) = FormatNumber(excel2.Worksheets("Data").Cells(2, 3).value, 1) & "kg"
                excel2.Worksheets("Report").Cells(12, 4) = FormatNumber(excel2.Worksheets("Data").Cells(2, 4).value, 2)
                ' IsWHO selects the band limits: 18.5, 25 and 30 here, or 18.5, 23 and 27.5 in the
                ' Else branch.
                If IsWHO = True Then
                    If bmi < 18.5 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Underweight" 'BMI
                    ElseIf bmi < 25 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Normal" 'BMI
                    ElseIf bmi < 30 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Overweight" 'BMI
                    ElseIf bmi >= 30 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Obese" 'BMI
                    End If
                    ' Row 16 is the weight change needed to reach the nearer band edge, since
                    ' weight = BMI × height². Example: height 1.60, weight 70, BMI about 27.3,
                    ' gives 25 × 2.56 − 70 = "-6.0kg". Inside the normal band the cell is blank.
                    If bmi >= 25 Then
                        excel2.Worksheets("Report").Cells(16, 2) = Format((25 * lastHeight * lastHeight) - lastWeight, "0.0") & "kg"  'Ideal BMI
                    Else
                        If bmi < 18.5 Then
                            excel2.Worksheets("Report").Cells(16, 2) = Format((18.5 * lastHeight * lastHeight) - lastWeight, "0.0") & "kg"  'Ideal BMI
                        Else
                            excel2.Worksheets("Report").Cells(16, 2) = ""  'Ideal BMI
                        End If
                    End If
                    ' Row 15 shows the weight range for the current height, e.g. 1.60 gives
                    ' "47.4kg - 64.0kg".
                    excel2.Worksheets("Report").Cells(15, 2) = Format(18.5 * lastHeight * lastHeight, "0.0") & "kg" & " - " & Format(25 * lastHeight * lastHeight, "0.0") & "kg" 'Ideal BMI Range
                Else
                    If bmi < 18.5 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Risk of Nutritional Deficiency" 'BMI
                    ElseIf bmi < 23 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Low Risk" 'BMI
                    ElseIf bmi < 27.5 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "Moderate Risk" 'BMI
                    ElseIf bmi >= 27.5 Then
                        excel2.Worksheets("Report").Cells(14, 2) = "High Risk" 'BMI
                    End If
                    ' Same calculation as the IsWHO branch, with 23 as the upper limit.
                    If bmi >= 23 Then
                        excel2.Worksheets("Report").Cells(16, 2) = Format((23 * lastHeight * lastHeight) - lastWeight, "0.0") & "kg"  'Ideal BMI
                    Else
                        If bmi < 18.5 Then
                            excel2.Worksheets("Report").Cells(16, 2) = Format((18.5 * lastHeight * lastHeight) - lastWeight, "0.0") & "kg"  'Ideal BMI
                        Else
                            excel2.Worksheets("Report").Cells(16, 2) = ""  'Ideal BMI
                        End If
                    End If
                    excel2.Worksheets("Report").Cells(15, 2) = Format(18.5 * lastHeight * lastHeight, "0.0") & "kg" & " - " & Format(23 * lastHeight * lastHeight, "0.0") & "kg" 'Ideal BMI Range
                End If
                ' Rows 17 and 18 are latest minus first weight and BMI; a negative result means a
                ' decrease.
                excel2.Worksheets("Report").Cells(17, 2) = Format(excel2.Worksheets("Data").Cells(intStart + 1, 3).value - excel2.Worksheets("Data").Cells(2, 3).value, "0.0") & "kg"
                excel2.Worksheets("Report").Cells(18, 2) = Format(excel2.Worksheets("Data").Cells(intStart + 1, 4).value - excel2.Worksheets("Data").Cells(2, 4).value, "0.00")
                ' Save before Close keeps Close from prompting; this copy is deleted anyway at the
                ' end.
                excel1.Workbooks(1).Save()
                excel1.Workbooks(1).Close()
                excel1.Quit()
                excel1 = Nothing
                ' The filled template is saved in place under the templatereport path reported
                ' below.
                excel2.Workbooks(1).Save()
                excel2.Workbooks(1).Close()
                excel2.Quit()
                excel2 = Nothing
                System.IO.File.Delete(filepath)
                MsgBox("Report stored as " & templatereport, MsgBoxStyle.Information, "Report Generated")
            End If
        Catch ex As Exception
            ' DisplayAlerts is turned off so Quit does not wait on a save prompt; the copied files
            ' are left on disk in this path.
            If excel1 IsNot Nothing Then excel1.DisplayAlerts = False : excel1.Quit()
            If excel2 IsNot Nothing Then excel2.DisplayAlerts = False : excel2.Quit()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Report Generation")
        End Try
	End Sub
End Class
