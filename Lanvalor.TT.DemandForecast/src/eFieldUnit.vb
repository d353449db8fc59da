''' <summary>
''' The yield units (APP_Unit rows with UnitType 4) that the demand setup converts into a yield per
''' hectare. The numbers are their UnitIDs, the same ones frmSupplyConfig in Lanvalor.TT.SupplyForecast tests (9, 10, 11, 23).
''' </summary>
Public Enum eFieldUnit
    ''' <summary>The yield per unit is already the yield per hectare.</summary>
    t_ha = 9
    ''' <summary>Drilled: drill width x 5000 x harvest % x yield per unit.</summary>
    kg_m2 = 10
    ''' <summary>Planted: plant density x harvest % x yield per unit.</summary>
    Plant_per_m2 = 11
    ''' <summary>Beds: (10000 / bed width) x harvest % x yield per unit.</summary>
    Ft_Box = 23
End Enum
