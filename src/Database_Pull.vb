''' <summary>
''' Turns a binary pour-count data file into a pour report, then writes that report out as rows, a
''' padded grid, CSV, tab-delimited text or a spreadsheet. DBRead_Report loads the whole file with
''' ReadBinaryFiletoArray and parses fixed-size item records into objPourCount objects. It hands
''' these to DB_GenerateCorrectedReport, which totals cost, retail and usage, merges same-named
''' items and splits them into brands and cocktails. The grid and CSV exports build on
''' PourReportToListOfStringArray, while the text and spreadsheet exports format their rows
''' directly.
''' </summary>
Module Database_Pull

    ''' <summary>
    ''' Reads the whole file in one ReadBytes call. ReadWrite sharing lets it open a file another
    ''' process still holds for writing. The length goes through CInt, so the file must stay under
    ''' Integer.MaxValue bytes.
    ''' </summary>
    Friend Function ReadBinaryFiletoArray(ByVal filename As String)
        Dim br As IO.BinaryReader
        Dim fs As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        br = New System.IO.BinaryReader(fs)
        Dim num_bytes As Integer = CInt(fs.Length)
        Dim bin_data() As Byte
        bin_data = br.ReadBytes(num_bytes)
        fs.Close()
        br.Close()
        Return bin_data
    End Function

    Friend Function DBRead_Report(ByVal DataFile As String) As objPourReport
        Dim DataArray = ReadBinaryFiletoArray(DataFile)
        ' Both times are doubles counting days, with the fraction as time of day, added to the
        ' fixed base tick count. The end time is at byte 0 and the start time at byte 2195
        ' (6*365+5).
        Dim ReportEndTime As DateTime = New DateTime(599264352000000000L).AddDays(BitConverter.ToDouble(DataArray, 0)) 'gives files end time
        Dim ReportStartTime As DateTime = New DateTime(599264352000000000L).AddDays(BitConverter.ToDouble(DataArray, (6 * 365) + 5)) 'gives files start time
        Dim temp_name(30) As Byte
        Dim temp_value(3) As Byte
        ' Item records start at byte 2628 and run back to back. Each is 187 bytes: 31 name, 43
        ' skipped, 12 counts, 12 retail, 20 ingredient slots, 60 amounts, 1 flag, 4 cost per ml
        ' and 4 bottle size.
        Dim NameStart As Integer = 2628
        Dim DataPoint As Integer = NameStart
        Dim pourlist As New List(Of objPourCount)
        ' The empty placeholder at index 0 makes the n-th record land at index n, which is what
        ' the ingredient indices in cocktail records point to.
        pourlist.Add(New objPourCount)
        Do While DataPoint < UBound(DataArray)
            Dim temp_pourdata As New objPourCount
            Dim temp_d_start As Integer = 0
            For temp_d_start = 0 To 30
                ' Zero padding becomes spaces so Trim strips it from the name.
                If DataArray(DataPoint) = 0 Then DataArray(DataPoint) = 32
                temp_name(temp_d_start) = DataArray(DataPoint)
                DataPoint += 1
            Next
            temp_pourdata.Name = System.Text.Encoding.ASCII.GetString(temp_name).Trim 'get item name
            DataPoint += 43
            For j = 1 To 3
                For i = 0 To 3
                    temp_value(i) = DataArray(DataPoint)
                    DataPoint += 1
                Next
                ' Each station count takes four bytes, but only the low two are used,
                ' little-endian: bytes 44 and 1 give 44 + 1*256 = 300.
                temp_pourdata(j) = temp_value(0) + temp_value(1) * 256 'get pour count value
            Next
            For j = 1 To 3
                For i = 0 To 3
                    temp_value(i) = DataArray(DataPoint)
                    DataPoint += 1
                Next
                temp_pourdata.Retail(j) = BitConverter.ToSingle(temp_value, 0)
            Next
            ' Only the first byte of each four-byte ingredient slot is read. Stepping back four
            ' first lets the loop add four before each read, so the reads hit offsets 0, 4, 8, 12
            ' and 16. The +4 after the loop then lands past the 20-byte block.
            DataPoint -= 4

            For j = 0 To 4
                DataPoint += 4
                temp_pourdata.Ingredient(j) = DataArray(DataPoint)
            Next
            DataPoint += 4

            'get ingredient amounts, temp_pourdata.IngAmount(ingredient, pour station)

            For k = 0 To 4 'amount of ingredients
                ' Amounts are stored ingredient-major: all three stations for ingredient 0, then
                ' ingredient 1, and so on.
                For i = 1 To 3 ' pour station
                    For j = 0 To 3
                        temp_value(j) = DataArray(DataPoint)
                        DataPoint += 1
                    Next
                    temp_pourdata.IngAmount(k, i) = BitConverter.ToSingle(temp_value, 0)

                Next
            Next
            ' Only a byte of exactly 1 marks a cocktail.
            temp_pourdata.Cocktail = (DataArray(DataPoint) = 1)
            DataPoint += 1

            For i = 0 To 3
                temp_value(i) = DataArray(DataPoint)
                DataPoint += 1
            Next
            temp_pourdata.CostPerML = BitConverter.ToSingle(temp_value, 0)


            For i = 0 To 3
                temp_value(i) = DataArray(DataPoint)
                DataPoint += 1
            Next
            temp_pourdata.BottleSize = BitConverter.ToSingle(temp_value, 0)

            pourlist.Add(temp_pourdata)
        Loop
        Dim CustName As String = GetFileOrDirectoryNameFromPath(GetDirectoryfromFilename(DataFile)).Replace("_", " ")
        Return DB_GenerateCorrectedReport(pourlist, CustName, ReportStartTime, ReportEndTime)
    End Function

    Friend Function DB_GenerateCorrectedReport(ByVal PourList As List(Of objPourCount), ByVal CustomerName As String, ByVal StartTime As DateTime, ByVal EndTime As DateTime) As objPourReport
        Dim temp_list As New List(Of objPourCount)
        Dim temp_pourreport As New objPourReport

        temp_pourreport.CustomerName = CustomerName
        temp_pourreport.StartTime = StartTime
        temp_pourreport.EndTime = EndTime

        ' This first pass fills the totals on the records themselves. It must finish before the
        ' merge because cocktails add volume to brand records anywhere in the list, earlier or
        ' later. Index 0 is skipped.
        For i As Integer = 1 To PourList.LongCount - 1
            If PourList(i).Cocktail = True Then
                For j = 1 To 3
                    For k = 0 To 4
                        ' Ingredient(k) is used directly as a list index: the cost comes from that
                        ' brand's CostPerML, and the volume is charged to that brand's
                        ' TotalUsed_ML. An index of 0 hits the placeholder, which never reaches
                        ' the report.
                        PourList(i).TotalCost += (PourList(PourList(i).Ingredient(k)).CostPerML * PourList(i).IngAmount(k, j)) * PourList(i)(j)
                        PourList(PourList(i).Ingredient(k)).TotalUsed_ML += PourList(i).IngAmount(k, j) * PourList(i)(j)
                    Next

                    PourList(i).TotalRetail += PourList(i).Retail(j) * PourList(i)(j)
                Next
            Else
                For j = 1 To 3
                    ' A plain brand uses ingredient slot 0 as its pour size. Example: CostPerML
                    ' 0.05, IngAmount(0,1) 30 and 10 pours at station 1 add 15 to cost and 300 ml
                    ' to usage.
                    PourList(i).TotalCost += (PourList(i).CostPerML * PourList(i).IngAmount(0, j)) * PourList(i)(j)
                    PourList(i).TotalRetail += PourList(i).Retail(j) * PourList(i)(j)
                    PourList(i).TotalUsed_ML += PourList(i).IngAmount(0, j) * PourList(i)(j)
                Next

            End If


        Next

        ' Records with an equal Name merge into the first one seen, and that object is changed in
        ' place. Only the three totals are summed; station counts, prices and the cocktail flag
        ' stay those of the first record.
        For i As Integer = 1 To PourList.LongCount - 1
            Dim AlreadyInList As Boolean = False
            For temp_i As Integer = 0 To temp_list.LongCount - 1
                If temp_list(temp_i).Name = PourList(i).Name Then
                    AlreadyInList = True
                    temp_list(temp_i).TotalCost += PourList(i).TotalCost
                    temp_list(temp_i).TotalRetail += PourList(i).TotalRetail
                    temp_list(temp_i).TotalUsed_ML += PourList(i).TotalUsed_ML
                    Exit For
                End If
            Next
            If AlreadyInList = False Then temp_list.Add(PourList(i))
        Next

        For Each item In temp_list
            If item.Cocktail Then
                temp_pourreport.ImportCocktailFromPourCount(item)
            Else
                temp_pourreport.ImportBrandFromPourCount(item)
            End If
        Next
        temp_pourreport.SortAllItemsbyName()

        Return temp_pourreport
    End Function

    ''' <summary>
    ''' Builds rows of differing widths: a title, the time range, an 11-column brand table, a
    ''' 7-column cocktail table, each with totals, and a summary row. A one-element empty array is a
    ''' blank row. The title name comes from TopForm.CustomerDataDirectory, not the report's
    ''' CustomerName.
    ''' </summary>
    Friend Function PourReportToListOfStringArray(ByVal PourReport As objPourReport) As List(Of String())
        Dim temp_list As New List(Of String())
        With temp_list
            .Add({"Pouring Detail & Pour Cost", GetFileOrDirectoryNameFromPath(TopForm.CustomerDataDirectory).Replace("_", " ")})
            .Add({""})
            .Add({"Pour Times: " & PourReport.StartTime & "-" & PourReport.EndTime})
            .Add({""})
            .Add({"Brand Name", "Pours: PS1", "Pours: PS2", "Pours: PS3", "Poured[oz]", "Bottle Size[ml]", "Units Used", "Cost/oz", "Retail", "Cost", "Return"})
            For Each temp_brand In PourReport.Brands
                .Add({temp_brand.Name, temp_brand(1), temp_brand(2), temp_brand(3), temp_brand.TotalUsed_Oz.ToString("N2"), temp_brand.BottleSize, temp_brand.UnitsUsed.ToString("N2"), temp_brand.CostPerOz.ToString("N4"), temp_brand.TotalRetail.ToString("N2"), temp_brand.TotalCost.ToString("N2"), temp_brand.Profit.ToString("N2")})
            Next
            With PourReport
                ' Empty cells under Bottle Size and Cost/oz keep the later totals aligned with the
                ' header.
                temp_list.Add({"Totals:", .TotalPours_Brand(1), .TotalPours_Brand(2), .TotalPours_Brand(3), .TotalOzsUsed.ToString("N2"), "", .TotalUnitsUsed.ToString("N2"), "", .TotalRetail_Brands.ToString("N2"), .TotalCost_Brands.ToString("N2"), .TotalProfit_Brands.ToString("N2")})
            End With

            .Add({""})
            .Add({"Brand Name", "Pours: PS1", "Pours: PS2", "Pours: PS3", "Retail", "Cost", "Return"})
            For Each temp_cocktail In PourReport.Cocktails
                .Add({temp_cocktail.Name, temp_cocktail(1), temp_cocktail(2), temp_cocktail(3), temp_cocktail.TotalRetail.ToString("N2"), temp_cocktail.TotalCost.ToString("N2"), temp_cocktail.Profit.ToString("N2")})
            Next
            With PourReport
                temp_list.Add({"Totals:", .TotalPours_Cocktails(1), .TotalPours_Cocktails(2), .TotalPours_Cocktails(3), .TotalRetail_Cocktails.ToString("N2"), .TotalCost_Cocktails.ToString("N2"), .TotalProfit_Cocktails.ToString("N2")})
            End With
            .Add({""})
            .Add({"", "Total Cost:", PourReport.TotalCost.ToString("N2"), "Total Retail:", PourReport.TotalRetail.ToString("N2"), "Total Return:", PourReport.TotalProfit.ToString("N2"), "Pour Cost:", Format(PourReport.PourCostPercentage(), "0.00") & "%"})
        End With

        Return temp_list
    End Function

    ''' <summary>
    ''' Pads the ragged rows into a rectangle. largest_width is an upper bound, not a count: the
    ''' 11-column rows give 10, and a blank row gets columns 1 to 10 set to "".
    ''' </summary>
    Friend Function PourReportTo2DStringArray(ByVal PourReport As objPourReport) As String(,)
        Dim TempList As List(Of String()) = PourReportToListOfStringArray(PourReport)
        Dim largest_width As Integer = 0
        For j As Integer = 0 To TempList.LongCount - 1
            If UBound(TempList(j)) > largest_width Then largest_width = UBound(TempList(j))
        Next
        Dim TempArray(TempList.LongCount - 1, largest_width) As String
        For i As Integer = 0 To TempList.LongCount - 1 'rows
            For j = 0 To UBound(TempList(i)) 'values from column
                TempArray(i, j) = TempList(i)(j)
            Next
            For k = UBound(TempList(i)) + 1 To largest_width
                TempArray(i, k) = ""
            Next
        Next
        Return TempArray
    End Function

    ''' <summary>
    ''' Writes the same rows as CSV, with every cell in double quotes. Short rows are padded with
    ''' bare commas, so a 7-column row gains 4 and every line has 11 fields.
    ''' </summary>
    Friend Sub PourReportToCSV(ByVal PourReport As objPourReport, ByVal filename As String)

        Dim temp_writer As IO.StreamWriter = CreateOrOverwriteTextFile(filename)
        Dim TempList As List(Of String()) = PourReportToListOfStringArray(PourReport)
        Dim largest_width As Integer = 0
        For j As Integer = 0 To TempList.LongCount - 1
            If UBound(TempList(j)) > largest_width Then largest_width = UBound(TempList(j))
        Next
        For i As Integer = 0 To TempList.LongCount - 1 'rows
            Dim line As String = """" & TempList(i)(0) & """"
            For j = 1 To UBound(TempList(i)) 'values from column
                line &= ",""" & TempList(i)(j) & """"
            Next
            For k = UBound(TempList(i)) + 1 To largest_width
                line &= ","
            Next
            temp_writer.WriteLine(line)
        Next
        temp_writer.Close()
    End Sub

    Friend Sub CSV_ReportToXLS(ByVal csv_filename As String, ByVal xls_filename As String)

    End Sub

    ''' <summary>
    ''' Writes the report as tab-delimited text into a fixed folder. The file name is the source
    ''' name after RemoveExtension, plus "_", fixed_extension and ".txt". The customer line comes
    ''' from the source file's directory.
    ''' </summary>
    Friend Sub PourReportToTabDelTextFile(ByVal PourReport As objPourReport, ByVal old_filename As String, ByVal fixed_extension As String)
        Dim temp_name As String = GetFileOrDirectoryNameFromPath(GetDirectoryfromFilename(old_filename)).Replace("_", " ")
        Dim temp_filename As String = "C:\Fixed Reports\" & RemoveExtension(GetFileOrDirectoryNameFromPath(old_filename)) & "_" & fixed_extension & ".txt"
        Dim temp_writer As IO.StreamWriter = CreateOrOverwriteTextFile(temp_filename)

        temp_writer.WriteLine("Pouring Detail & Pour Cost")
        temp_writer.WriteLine(temp_name)
        temp_writer.WriteLine("")
        temp_writer.WriteLine("Pour Times: " & PourReport.StartTime & "-" & PourReport.EndTime)
        temp_writer.WriteLine("")
        temp_writer.WriteLine("Brand Name" & vbTab & "Pours: PS1" & vbTab & "Pours: PS2" & vbTab & "Pours: PS3" & vbTab & "Poured[oz]" & vbTab & "Bottle Size[ml]" & vbTab & "Units Used" & vbTab & "Cost/oz" & vbTab & "Retail" & vbTab & "Cost" & vbTab & "Return")
        For Each temp_brand In PourReport.Brands
            temp_writer.WriteLine(temp_brand.Name & vbTab & temp_brand(1) & vbTab & temp_brand(2) & vbTab & temp_brand(3) & vbTab & temp_brand.TotalUsed_Oz.ToString("N2") & vbTab & temp_brand.BottleSize & vbTab & temp_brand.UnitsUsed.ToString("N2") & vbTab & temp_brand.CostPerOz.ToString("N4") & vbTab & temp_brand.TotalRetail.ToString("N2") & vbTab & temp_brand.TotalCost.ToString("N2") & vbTab & temp_brand.Profit.ToString("N2"))
        Next
        With PourReport
            ' Double tabs leave the Bottle Size and Cost/oz columns empty so the totals line up
            ' with the header.
            temp_writer.WriteLine("Totals:" & vbTab & .TotalPours_Brand(1) & vbTab & .TotalPours_Brand(2) & vbTab & .TotalPours_Brand(3) & vbTab & .TotalOzsUsed.ToString("N2") & vbTab & vbTab & .TotalUnitsUsed.ToString("N2") & vbTab & vbTab & .TotalRetail_Brands.ToString("N2") & vbTab & .TotalCost_Brands.ToString("N2") & vbTab & .TotalProfit_Brands.ToString("N2"))
        End With
        temp_writer.WriteLine()
        temp_writer.WriteLine("Cocktail Name" & vbTab & "Pours: PS1" & vbTab & "Pours: PS2" & vbTab & "Pours: PS3" & vbTab & "Retail" & vbTab & "Cost" & vbTab & "Return")
        For Each temp_cocktail In PourReport.Cocktails
            temp_writer.WriteLine(temp_cocktail.Name & vbTab & temp_cocktail(1) & vbTab & temp_cocktail(2) & vbTab & temp_cocktail(3) & vbTab & temp_cocktail.TotalRetail.ToString("N2") & vbTab & temp_cocktail.TotalCost.ToString("N2") & vbTab & temp_cocktail.Profit.ToString("N2"))
        Next
        With PourReport
            temp_writer.WriteLine("Totals:" & vbTab & .TotalPours_Cocktails(1) & vbTab & .TotalPours_Cocktails(2) & vbTab & .TotalPours_Cocktails(3) & vbTab & .TotalRetail_Cocktails.ToString("N2") & vbTab & .TotalCost_Cocktails.ToString("N2") & vbTab & .TotalProfit_Cocktails.ToString("N2"))
        End With
        temp_writer.WriteLine()
        temp_writer.WriteLine("Total Cost:" & vbTab & PourReport.TotalCost.ToString("N2") & vbTab & "Total Retail:" & vbTab & PourReport.TotalRetail.ToString("N2") & vbTab & "Total Return:" & vbTab & PourReport.TotalProfit.ToString("N2") & vbTab & vbTab & "Pour Cost %:" & vbTab & Format(PourReport.PourCostPercentage(), "0.00"))
        temp_writer.Close()
    End Sub

    ''' <summary>
    ''' Exports only the brand rows and their totals, with no headings or cocktails, starting at row
    ''' 4, column 1 of a new Excel_SpreadSheet.
    ''' </summary>
    Friend Sub PourReportToExcelDoc(ByVal PourReport As objPourReport, ByVal filename As String)
        Dim temp_list As New List(Of Object)
        For Each temp_brand In PourReport.Brands
            temp_list.Add({temp_brand.Name, temp_brand(1), temp_brand(2), temp_brand(3), temp_brand.TotalUsed_Oz.ToString("N2"), temp_brand.BottleSize, temp_brand.UnitsUsed.ToString("N2"), temp_brand.CostPerOz.ToString("N4"), temp_brand.TotalRetail.ToString("N2"), temp_brand.TotalCost.ToString("N2"), temp_brand.Profit.ToString("N2")})
        Next
        With PourReport
            temp_list.Add({"Totals:", .TotalPours_Brand(1), .TotalPours_Brand(2), .TotalPours_Brand(3), .TotalOzsUsed.ToString("N2"), "", .TotalUnitsUsed.ToString("N2"), "", .TotalRetail_Brands.ToString("N2"), .TotalCost_Brands.ToString("N2"), .TotalProfit_Brands.ToString("N2")})
        End With

        Dim temp_ex As New Excel_SpreadSheet
        Dim xlws = temp_ex.xlWorkSheet
        Dim startrow As Integer = 4
        temp_ex.AddListToWorkSheet(xlws, startrow, 1, temp_list, True, True)
        startrow += temp_list.LongCount
        temp_ex.Save(filename, True)
    End Sub

End Module
