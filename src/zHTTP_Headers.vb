''' <summary>
''' Defines Short codes for named HTTP header variants in two bands, -1 through 6 and 100 through
''' 119, where extra bound constants reuse member values to mark where sub-bands start and end.
''' </summary>
Module zHTTP_Headers

    ''' <summary>
    ''' Codes in this first band run without gaps from -1 to 6 and stay clear of the 100 to 119
    ''' band.
    ''' </summary>
    Public Const HTTP_GET As Short = -1
    Public Const HTTP_GET2 As Short = 0
    Public Const HTTP_WILF As Short = 1
    Public Const HTTP_NET4_7 As Short = 2
    Public Const HTTP_IE3_01 As Short = 3
    Public Const HTTP_ITC As Short = 4
    Public Const HTTP_NET4_61 As Short = 5
    Public Const HTTP_IE5 As Short = 6

    ''' <summary>
    ''' HTTP_START shares 100 with HTTP_SIMPLE_GET, and HTTP_MAIN_END shares 104 with HTTP_EXCITE,
    ''' so that span holds five codes, 100 to 104.
    ''' </summary>
    Public Const HTTP_START As Short = 100
    Public Const HTTP_SIMPLE_GET As Short = 100
    Public Const HTTP_ALTAVISTA As Short = 101
    Public Const HTTP_INKTOMI As Short = 102
    Public Const HTTP_LYCOS As Short = 103
    Public Const HTTP_EXCITE As Short = 104
    Public Const HTTP_MAIN_END As Short = 104

    Public Const HTTP_YAHOO As Short = 105
    Public Const HTTP_INKTOMI2 As Short = 106
    Public Const HTTP_GOOGLE As Short = 107
    ''' <summary>
    ''' HTTP_MIDDLE equals HTTP_GOOGLE at 107, closing the sub-band 105 to 107.
    ''' </summary>
    Public Const HTTP_MIDDLE As Short = 107

    Public Const HTTP_MIRAGO As Short = 108
    Public Const HTTP_IBM As Short = 109
    Public Const HTTP_INFOBEE As Short = 110
    Public Const HTTP_ESI As Short = 111
    Public Const HTTP_ALLTHEWEB As Short = 112
    Public Const HTTP_WEBSENSE As Short = 113
    Public Const HTTP_DIIBOT As Short = 114
    Public Const HTTP_MINDCRAWLER As Short = 115
    Public Const HTTP_TELLINCO As Short = 116
    Public Const HTTP_TERACRAWL As Short = 117
    Public Const HTTP_SEARCHEDU As Short = 118
    Public Const HTTP_ACOON As Short = 119

    ''' <summary>
    ''' Equals HTTP_ACOON, the highest code, so a new code above 119 leaves this bound behind unless
    ''' it is raised too.
    ''' </summary>
    Public Const HTTP_ALL_END As Short = 119

End Module
