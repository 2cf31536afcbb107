''' <summary>
''' Marks this assembly for R_Utility.R_GetMessage: GetType(Resources_Dummy_Class) names the assembly whose
''' resource set GeneratePDFtoStorageFrontResources_msgrsc holds the program's label and error texts.
''' </summary>
Public Class Resources_Dummy_Class
End Class
