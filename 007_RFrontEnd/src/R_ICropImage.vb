' Crop frame contract: maximum, minimum and current frame size, and frame colour.
Imports Telerik.WinControls.Primitives


Public Interface R_ICropImage

    Property R_FrameMaxSize As Size
    Property R_FrameMinSize As Size
    Property R_FrameSize As Size
    Property R_FrameColor As Color

End Interface
