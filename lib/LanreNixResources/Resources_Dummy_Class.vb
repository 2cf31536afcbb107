''' <summary>
''' Marks this assembly for R_Utility.R_GetMessage: GetType(Resources_Dummy_Class) names the assembly
''' whose resource sets hold R_FrontEnd's texts (R_FrontEnd_msgrsc, TallaTec_msgrsc) and its error
''' messages (LanreNix, keys are the lowercased EFC codes).
''' </summary>
Public Class Resources_Dummy_Class
End Class
