''' <summary>
''' Contract for collecting controls, each passed as an untyped Object, into ADD, EDIT, HASDATA,
''' OTHER, grid, update/save, button and inquiry collections. The _SetCol methods then apply a
''' Boolean status to the ADD, EDIT, HASDATA and OTHER collections.
''' </summary>
Friend Interface R_IEnableConductorControl
    Sub CollectADD(ByVal poControl As Object)
    Sub CollectEDIT(ByVal poControl As Object)
    Sub CollectHASDATA(ByVal poControl As Object)
    Sub CollectOTHER(ByVal poControl As Object)
    Sub CollectGRID(ByVal poControl As Object)
    Sub CollectUPDSAV(ByVal poControl As Object)
    Sub CollectButton(ByVal poControl As Object)
    Sub _SetCol_Add(ByVal plStatus As Boolean)
    Sub _SetCol_Edit(ByVal plStatus As Boolean)
    Sub _SetCol_Hasdata(ByVal plStatus As Boolean)
    Sub _SetCol_Other(ByVal plStatus As Boolean)
    Sub CollectInquiry(ByVal poControl As Object)
End Interface
