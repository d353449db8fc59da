Imports System.Data.SqlClient

''' <summary>
''' Reads single option values from the APP_Config table, keyed by the numbers in eOptionID. When
''' the table is missing, the row is missing, the value is null, or the read fails, it returns 0 in
''' place of the stored value.
''' </summary>
Public Class clsConfig
    ''' <summary>
    ''' Each number is the OptionID of one row in APP_Config. The second group of names reuses those
    ''' numbers, so different names read the same row.
    ''' </summary>
    Public Enum eOptionID
        BarcodeGeneration = 1
        DefaultWebURL = 2
        DefaultRSSFeed = 3
        ClientVersion = 4
        ClientUpdate = 5
        KioskVersion = 6
        KioskUpdate = 7
        GoodsIntakeDelivery = 8
        BarcodeLabelFormat = 9
        BarcodeCustomHeight = 10
        BarcodeCustomWidth = 11
        BarcodeMarginTop = 12
        BarcodeMarginLeft = 13
        BarcodeMarginRight = 14
        BarcodeMarginBottom = 15
        BarcodeLabelOrganicText = 16
        ReportServiceURL = 17
        ReportsURL = 18
        ReportsDirectory = 19
        IntakeConsignmentForce = 20
        HasDataSyncService = 21
        ReportLogoLocation = 22
        DefaultCurrencyID = 23
        PDAFieldQAScreen = 24
        AutoforecastSP = 25
        IntakeCertificateID = 26
        ForceSalesOrderRef = 27
        ProductUnitType = 28
        IncProposedEHD = 29
        DateCodeGeneration = 30
        DefaultConsignmentStatus = 31
        DefaultProductionStatus = 32
        DefaultSalesStatus = 33
        FromProductionMode = 34
        SupplierDisplayMode = 35
        AutoCalcIntakeWeight = 36
        AutoCalcProductionWeight = 37
        ''' <summary>
        ''' No member has the value 38, so LabelPerCrate reads row 39, not 38.
        ''' </summary>
        LabelPerCrate = 39
        ForceIntakeFieldRef = 40
        ForceIntakeUnitType = 41
        DisableDispatchGDN = 42
        AutoGenerateGRN = 43
        DefaultBarcodeLength = 44
        ForceDeliverySupplier = 45
        KioskPrinterDialog = 46
        WeekStartDay = 47
        IntakeBarcodeCommand = 48
        IntakeBarcodeStockCommand = 49
        IntakeBarcodeDispatchCommand = 50
        StockBatchQAStatusCommand = 51
        DispatchItemView = 52
        UseEHDCache = 53
        DispatchQACommand = 54
        AllowCompleteEmptyJob = 55
        HarvestAllocationCommand = 56
        QAReportModule = 57
        CustomerAvailabilityMode = 58
        UseDeliveryLookups = 59
        DispatchSplitPallet = 60
        RotateTransform = 61
        TranslateTransformX = 62
        TranslateTransformY = 63
        SplitBarcodeCommand = 64
        SplitBarcodeDispatchCommand = 65
        Trace_OrderFieldDetailsCommand = 66
        Trace_OrderFieldHistoryCommand = 67
        EmailAddress = 68
        DeliverySupplierListCommand = 69
        DispatchRPTCommand = 70
        DispatchSingleOrder = 71
        DispatchRPTSubCommand = 72
        StockBatchIntakeDays = 73
        StockQuantityDecimals = 74
        RPT_ProductionBarcode_Stock_Command = 75
        RPT_ProductionBarcode_Command = 76
        CWData_LastUpdated_WarningDays = 77
        StockMovementReportCommand = 78
        RPT_ProductionBarcode_Dispatch_Command = 79
        QRY_ArrivalQADateRange_Command = 80
        MinProductionDateDays = 81
        MaxProductionDateDays = 82
        MultipleGoodsIntakes = 83
        DisableUserStockWeightsInAdjustStock = 84
        ProductionOutputQuantityType = 85

        ' Other names the modules use for the options above.
        BarcodeEngine = BarcodeGeneration
        ''' <summary>
        ''' An alias has the same value as the member it names, so it compares equal and queries the
        ''' same row; RSUrl and ReportsURL both read OptionID 18. Calling ToString on such a value
        ''' may give any of the names that share its number.
        ''' </summary>
        Barcode_BarcodeEngine = BarcodeGeneration
        DefaultBarcodeEngineByNo = BarcodeGeneration
        ProductionOutputBarcodeEngine = BarcodeGeneration
        ReportingServiceURL = ReportServiceURL
        RSUrl = ReportsURL
        RSFolder = ReportsDirectory
        Notifications = HasDataSyncService
        intProductUnitType = ProductUnitType
        ProductType = ProductUnitType
        opt_EHDSource = IncProposedEHD
        intDefaultProductionJobStatus = DefaultProductionStatus
        ProductionAutoCalcWeight = AutoCalcProductionWeight
        NORVANIX = DisableDispatchGDN
        Barcode_LengthStaticBarcode = DefaultBarcodeLength
        txtBarcodeMinChars = DefaultBarcodeLength
        zt_option_UpdateQAStoredProcedure = StockBatchQAStatusCommand
        RPT_DispatchQA = DispatchQACommand
        SP_Dispatch = DispatchQACommand
        OutputFinalClosesLine = AllowCompleteEmptyJob
        opt_UseAltFieldAllocation = HarvestAllocationCommand
        opt_Link_To_PB = QAReportModule
        SplitPallet = DispatchSplitPallet
        GrowerTrace_TOSQLQuery = Trace_OrderFieldDetailsCommand
        FieldHistory_SQLQuery = Trace_OrderFieldHistoryCommand
        PrintDN = DispatchRPTCommand
        intDispatchSingleOrder = DispatchSingleOrder
        PrintDNp = DispatchRPTSubCommand
        azcIDM_QUANTITY_DECIMALS = StockQuantityDecimals
        intStockQuantityDecimals = StockQuantityDecimals
        ProductQuantityDecimals = StockQuantityDecimals
        opt_CWUpdateGracePeriod = CWData_LastUpdated_WarningDays
        StockMovementAlternateReport = StockMovementReportCommand
        intMaxProductionDaysFrom = MinProductionDateDays
        intMaxProductionDaysTo = MaxProductionDateDays
        ''' <summary>
        ''' ePackhouseMode and intAllowSplitWeightEdit both read row 84.
        ''' </summary>
        ePackhouseMode = DisableUserStockWeightsInAdjustStock
        intAllowSplitWeightEdit = DisableUserStockWeightsInAdjustStock
    End Enum

    ''' <summary>
    ''' The function has no As clause, so it returns Object: the OptionValue column exactly as read,
    ''' or the Integer 0. Callers must convert the result themselves. For example,
    ''' GetSetting(eOptionID.WeekStartDay) runs SELECT * FROM APP_Config WHERE (OptionID = 47).
    ''' </summary>
    Public Function GetSetting(ByVal pOptionID As eOptionID)
        Dim myReader As SqlDataReader = Nothing
        Try
            ' The table is checked first, so a database without APP_Config gives 0 instead of a
            ' logged error.
            If PMdb.TableExists("APP_Config") = False Then
                GetSetting = 0
                Exit Function
            End If
            ' Concatenating the enum with & inserts its number, not its name, so aliases produce
            ' identical SQL.
            Dim strSQL As String = "SELECT * FROM APP_Config WHERE (OptionID = " & pOptionID & ")"
            Dim myCmd As SqlCommand = New SqlCommand(strSQL, PMdb.cnn)
            ' Nothing in this method opens PMdb.cnn; the connection must already be open when the
            ' command runs.
            myReader = myCmd.ExecuteReader
            If myReader.HasRows = True Then
                ' Only the first row is read, so a duplicate OptionID row is ignored.
                myReader.Read()
                ' A DBNull in OptionValue gives 0, the same as a missing row.
                If IsNull(myReader("OptionValue")) Then
                    GetSetting = 0
                    Exit Function
                Else
                    GetSetting = myReader("OptionValue")
                    Exit Function
                End If
            Else
                GetSetting = 0
                Exit Function
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsConfig.GetSetting", eErrorLevel.Medium)
            GetSetting = 0
            Exit Function
        Finally
            ' The Finally block also runs after each Exit Function above. It closes the reader
            ' because SqlClient allows only one open reader per connection, and a reader left open
            ' would make the next command on PMdb.cnn fail.
            If myReader Is Nothing = False Then
                If myReader.IsClosed = False Then myReader.Close()
            End If
        End Try
    End Function

End Class
