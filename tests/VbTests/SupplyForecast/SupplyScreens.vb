Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports RentaRio

Namespace SupplyForecast

    ''' <summary>
    ''' Opens the Supply Forecast screens as T&amp;T Office's MenuAction does (LoadFormPermissions for the menu row, then Lanvalor.TT.Common's Forms.Show
    ''' loading Lanvalor.TT.SupplyForecast.dll from AppPath into an MDI parent) and reaches their controls and handlers
    ''' by name, as a user's clicks reach them. Rows a test makes are given names of its own and removed afterwards.
    ''' </summary>
    Public Class SupplyScreens
        Implements IDisposable

        Public Const ModuleAssembly As String = "Lanvalor.TT.SupplyForecast"
        Private Shared mdi As Form
        Private ReadOnly cleanup As New List(Of String)
        Private ReadOnly tag As String = Guid.NewGuid.ToString("N").Substring(0, 6)
        Private Shared intNext As Integer = 0

        Public Sub New()
            ' Errors go to ErrorLog.log instead of a message box that would stop an unattended run.
            SystemGlobals.IsService = True
            TTCore.TTDatabase.SignInAdmin()
        End Sub

        Public Function ShowScreen(ByVal pForm As String, ByVal pMenuID As Integer) As Form
            If mdi Is Nothing OrElse mdi.IsDisposed Then
                mdi = New Form With {.IsMdiContainer = True, .Width = 1200, .Height = 800}
                mdi.Show()
                SystemGlobals.Forms.SetMDIForm(mdi)
            End If
            UserGlobals.LoadFormPermissions(eApplication.ttMAIN, pMenuID)
            SystemGlobals.Forms.Show(pForm, True, ModuleAssembly)
            Dim frm As Form = SystemGlobals.Forms.GetLoadedForm(pForm)
            If frm Is Nothing Then Throw New InvalidOperationException(pForm & " did not open; see " & SystemGlobals.AppPath & "ErrorLog.log")
            Application.DoEvents()
            Return frm
        End Function

        Public Shared Sub CloseScreen(ByVal frm As Form)
            SystemGlobals.Forms.Remove(frm)
            If Not frm.IsDisposed Then frm.Close()
            Application.DoEvents()
        End Sub

        Public Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal pName As String) As T
            Return CType(frm.Controls.Find(pName, True).Single(), T)
        End Function

        ''' <summary>Runs the screen's handler pName with the sender and event arguments its event passes.</summary>
        Public Shared Sub Raise(ByVal frm As Form, ByVal pName As String, ByVal sender As Object, ByVal e As EventArgs)
            Dim m As MethodInfo = frm.GetType.GetMethod(pName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            Try
                m.Invoke(frm, New Object() {sender, e})
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        End Sub

        ''' <summary>Clicks the named button (its Click handler btnX_Click), answering each message box with pAnswer.</summary>
        Public Shared Function Click(ByVal frm As Form, ByVal pButton As String, Optional ByVal pAnswer As String = "Yes") As List(Of String)
            Return Answer(pAnswer, Sub() Raise(frm, pButton & "_Click", Ctl(Of Control)(frm, pButton), EventArgs.Empty))
        End Function

        ''' <summary>Selects the combo item with this ID (raising SelectedIndexChanged as a user's choice does).</summary>
        Public Shared Sub Choose(ByVal cbo As FlatComboBox, ByVal pID As Integer)
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), FlatComboBoxItem).ID = pID Then
                    cbo.SelectedIndex = i
                    Return
                End If
            Next
            Throw New ArgumentException(pID & " is not in " & cbo.Name)
        End Sub

        ''' <summary>Runs pAction pressing pButton (else closing) on every message box it shows; returns their texts.</summary>
        Public Shared Function Answer(ByVal pButton As String, ByVal pAction As Action) As List(Of String)
            Dim texts As New List(Of String)
            Dim tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If f.GetType.Name.Contains("MessageBox") Then
                                             texts.Add(String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                             Dim btn As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = pButton)
                                             If btn IsNot Nothing Then btn.PerformClick() Else f.Close()
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            Try
                pAction()
            Finally
                tmr.Stop()
                tmr.Dispose()
            End Try
            Return texts
        End Function

        ' ---------------------------------------------------------------- rows of the test's own
        Public Shared Function Exec(ByVal pSQL As String) As Integer
            Return New SqlCommand(pSQL, SystemGlobals.PMdb.cnn).ExecuteNonQuery()
        End Function

        Public Shared Function Scalar(ByVal pSQL As String) As Object
            Return TTCore.TTDatabase.Scalar(pSQL)
        End Function

        Public Shared Function SQLDate(ByVal d As Date) As String
            Return SystemFunctions.SQLDate(d, True)
        End Function

        ''' <summary>Inserts a row, returns its new ID and removes the row when the test ends.</summary>
        Public Function Insert(ByVal pTable As String, ByVal pIDField As String, ByVal pColumns As String, ByVal pValues As String) As Integer
            Exec("INSERT INTO " & pTable & " (" & pColumns & ") VALUES (" & pValues & ")")
            Dim id As Integer = CInt(Scalar("SELECT MAX(" & pIDField & ") FROM " & pTable))
            cleanup.Add("DELETE FROM " & pTable & " WHERE " & pIDField & " = " & id)
            Return id
        End Function

        ''' <summary>Runs pSQL when the test ends.</summary>
        Public Sub OnDispose(ByVal pSQL As String)
            cleanup.Add(pSQL)
        End Sub

        ''' <summary>A text (or number) no other row uses.</summary>
        Public Function Name(ByVal pPrefix As String) As String
            intNext += 1
            Return pPrefix & " " & tag & intNext
        End Function

        Public Function StockCode(Optional ByVal blnTransplanted As Boolean = False) As Integer
            Dim id As Integer = Insert("PM_StockCode", "StockCodeID", "StockTypeID, StockCode, Description, Transplanted",
                                       "1, '" & Name("SF") & "', 'Supply test crop', " & If(blnTransplanted, 1, 0))
            cleanup.Add("DELETE FROM PM_SupplySetupHarvest WHERE SupplySetupID IN (SELECT SupplySetupID FROM PM_SupplySetup WHERE StockCodeID = " & id & ")")
            cleanup.Add("DELETE FROM PM_SupplySetup WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_FieldHarvestAssessment WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_DemandForecast WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_DemandAllocatonField WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_DemandSetup WHERE StockCodeID = " & id)
            Return id
        End Function

        Public Function Region(Optional ByVal pLeadTime As Integer = 0) As Integer
            Return Insert("PM_Region", "RegionID", "RegionName, RegionLevel, HarvestLeadTime", "'" & Name("Region") & "', 1, " & pLeadTime)
        End Function

        Public Function Customer() As Integer
            Return Insert("PM_Customer", "CustomerID", "CustomerName", "'" & Name("Customer") & "'")
        End Function

        ''' <summary>A grower (supplier type 1) in pRegionID with one CropWalker farm; pFarmerID is its farmer.</summary>
        Public Function Grower(ByVal pRegionID As Integer, ByRef pFarmerID As Integer) As Integer
            pFarmerID = Insert("CW_Farmer", "PMFarmerID", "FarmerName", "'" & Name("Farmer") & "'")
            Dim intFarm As Integer = Insert("CW_Farm", "PMFarmID", "PMFarmerID, FarmName", pFarmerID & ", '" & Name("Farm") & "'")
            Return Insert("PM_Supplier", "SupplierID", "SupplierCode, SupplierName, SupplierTypeID, RegionID, CountryID, PMFarmID",
                          "'" & Name("G") & "', '" & Name("Grower") & "', 1, " & pRegionID & ", 1, " & intFarm)
        End Function

        Public Function Field(ByVal pFarmerID As Integer, ByRef pGUID As Guid) As Integer
            pGUID = Guid.NewGuid
            Return Insert("CW_Field", "PMFieldID", "PMFieldGUID, PMFarmerID, FieldName", "'" & pGUID.ToString & "', " & pFarmerID & ", '" & Name("Field") & "'")
        End Function

        ''' <summary>A cropping of pArea ha of crop pCropCode on the field; returns its ID, pGUID its key.</summary>
        Public Function Cropping(ByVal pFieldID As Integer, ByVal pCropCode As String, ByVal pDrill As Date, ByVal pHarvest As Date,
                                 ByVal pArea As Single, ByRef pGUID As Guid) As Integer
            pGUID = Guid.NewGuid
            Return Insert("CW_FieldCropping", "PMFieldCroppingID", "PMFieldCroppingGUID, PMFieldID, CropCode, Variety, DrillDate, HarvestDate, Area",
                          "'" & pGUID.ToString & "', " & pFieldID & ", '" & pCropCode & "', 'Test variety', " & SQLDate(pDrill) & ", " & SQLDate(pHarvest) & ", " & pArea)
        End Function

        ''' <summary>A current assessment of the cropping: pYield over each ha, harvest starting pDate.</summary>
        Public Sub Assessment(ByVal pCropping As Guid, ByVal pStockCodeID As Integer, ByVal pDate As Date, ByVal pYield As Single)
            Insert("PM_FieldHarvestAssessment", "HarvestAssessmentID", "PMFieldCroppingGUID, StockCodeID, IsCurrent, RecordStatus, AssessmentDate, EndDate, QAScore, TargetCut, YieldAmount, UserID, Updated",
                   "'" & pCropping.ToString & "', " & pStockCodeID & ", 1, 0, " & SQLDate(pDate) & ", " & SQLDate(pDate.AddDays(7)) & ", 1, 100, " & pYield & ", 1, NOW()")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            cleanup.Reverse()
            For Each s As String In cleanup
                Exec(s)
            Next
        End Sub

    End Class

End Namespace
