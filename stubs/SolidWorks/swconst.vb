' Stand-in for the CAD program's API (not the real one): the constants the program uses. Values
' follow the program's own literals (document types 1/2/3, selection types 12 and 14, the paper
' codes SheetSetup writes); the others are only distinct.
Namespace SolidWorks.Interop.swconst

    Public Enum swDocumentTypes_e
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
    End Enum

    Public Enum swSelectType_e
        swSelDRAWINGVIEWS = 12
        swSelDIMENSIONS = 14
        swSelCOMPONENTS = 20
        swSelBOMFEATURES = 97
        swSelANNOTATIONTABLES = 98
    End Enum

    Public Enum swDwgPaperSizes_e
        swDwgPaperA4size = 6
        swDwgPaperA4sizeVertical = 7
        swDwgPaperA3size = 8
        swDwgPaperA2size = 9
        swDwgPaperA1size = 10
        swDwgPaperA0size = 11
        swDwgPapersUserDefined = 12
    End Enum

    Public Enum swDimensionType_e
        swLinearDimension = 2
    End Enum

    Public Enum swOpenDocOptions_e
        swOpenDocOptions_Silent = 1
    End Enum

    Public Enum swSaveAsOptions_e
        swSaveAsOptions_CopyAndOpen = 512
    End Enum

    Public Enum swUserPreferenceIntegerValue_e
        swDisplayStyleTangentEdgesDrwDisplayType = 1
    End Enum

    Public Enum swUserPreferenceOption_e
        swDetailingNoOptionSpecified = 0
    End Enum

    Public Enum swCustomPropertyAddOption_e
        swCustomPropertyOnlyIfNew = 0
        swCustomPropertyDeleteAndAdd = 1
    End Enum

End Namespace
