Option Compare Text

Partial Module vbvar

    ''' <summary>
    ''' WHERE FAITESTOSTAMPA SENDS THE OFFER TEXT.
    ''' </summary>
    Public Enum OUT_TYPE
        ''' <summary>
        ''' THE TWO WORD TARGETS: VISIB SHOWS THE DOCUMENT, INVISIB PRINTS IT (OFFERSHOW'S WORD AND
        ''' PRINT BUTTONS).
        ''' </summary>
        MS_WORD_VISIB
        MS_WORD_INVISIB
        PDF2
        DOCX
        ''' <summary>
        ''' THE OFFER SCREEN'S RICH TEXT BOX, FILLED ON LOAD.
        ''' </summary>
        rtf_BOX
        XLSX
    End Enum

    Enum Excel_Formats
        xls
        xlsx
        xlsx3
    End Enum

    Enum PDF2_SECTION
        Simple_Text
        Simple_Text_With_Tabs
        Box_AddText
    End Enum

    Enum DOCX_SECTION
        Simple_Text
        Simple_Text_With_Tabs
    End Enum

End Module
