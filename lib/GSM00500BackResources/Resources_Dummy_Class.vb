''' <summary>
''' Marks this assembly for R_Utility.R_GetError / R_GetMessage: GetType(Resources_Dummy_Class)
''' names the assembly whose resource set GSM00500BackResources_msgrsc holds the PS* messages.
''' </summary>
Public Class Resources_Dummy_Class
End Class
