''' <summary>
''' The gear's parameters as one record (gears_obj.P): filled from clsGear by GearGeoPGet, from a
''' parameter file by XmlGeometryLoad, and read by the drawing and the CAD output.
''' </summary>
Class GearParaValue
    Public b_Status As Boolean
    ' Base
    Public i_GStd As Integer
    Public d_NRTol As Double
    Public d_y As Double
    Public d_c As Double
    Public d_k As Double
    ' Main
    Public s_GP As String = ""
    Public i_GT As Integer
    Public d_m As Double
    Public d_z As Double
    Public d_d As Double
    Public d_a As Double
    Public d_db As Double
    ' Profile
    Public s_GPV As String = ""
    Public d_v As Double
    Public d_x As Double
    Public d_s As Double
    Public d_e As Double
    Public d_sb As Double
    Public d_eb As Double
    Public d_zw As Double
    Public d_w As Double
    Public d_rd As Double
    Public d_rdm As Double
    Public d_rma As Double
    ' Diameters
    Public s_GPD As String = ""
    Public d_da As Double
    Public d_df As Double
    ' Rounding and chamfers
    Public s_GPBC As String = ""
    Public d_dar As Double
    Public d_dafd As Double
    Public d_dafa As Double
    Public d_dfr As Double
    Public d_dffd As Double
    Public d_dffa As Double
    ' Testing measures
    Public d_tzw As Double
    Public d_tw As Double
    Public d_trd As Double
    Public d_trdm As Double
    Public d_trma As Double
    Public d_trdd As Double
    ' Geometry
    Public i_NoT As Integer
    Public i_EvGeo As Integer
    Public d_EvTol As Double
    Public s_FigureName As String = ""
    Public d_XCentre As Double
    Public d_YCentre As Double
    Public d_Angle As Double
End Class
