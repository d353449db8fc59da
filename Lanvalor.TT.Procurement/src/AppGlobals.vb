''' <summary>
''' Globals of the Procurement module. MyApp, myConfig and InitialiseModule are the shared ones in
''' Lanvalor.TT.Common.AppGlobals.
''' </summary>
Public Module AppGlobals

    ''' <summary>
    ''' The harvest crew last chosen on frmHarvestAllocation (a PM_UserGroup ID, 0 for none).
    ''' frmPrintHarvestAllocation preselects it; frmHarvestAllocation clears it when it closes.
    ''' </summary>
    Public gHarvestCrewID As Integer

End Module
