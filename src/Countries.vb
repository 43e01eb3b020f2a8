' Infers a country from a free-text location, such as a Twitter profile's location field, by
' matching it against built-in lists of two-letter state and province codes, country names, states
' and regions, and cities. s_FindCountryInTwitterLocationField drives the lookup. It takes the
' last part of the text and tries the code, country, region and city matchers in turn, then
' retries with the last word, and finally searches the whole text for a few fixed phrases.
' AddCountryColToFile applies that lookup to one column of every data row in a tab-delimited file.
' Each matcher keeps its lists in Static locals, splits the pipe-joined strings into arrays on its
' first call and reuses them afterwards, and looks names up with
' modFind.i_FindStringPositionInSortedArray, treating a result of zero or more as a hit. The first
' list or case that matches decides the country, so the order of the checks settles names that
' appear in more than one list.
Option Explicit On
Imports VB = Microsoft.VisualBasic


Module Countries
    ' if sLocation contains a state, city or abbreviation distinctive to a country, return that country, otherwise return ""
    Public Function s_MatchTwoLetterCodeToCountry(ByRef sTwoLetters As String) As String
        ' Maps a two-letter US state or Canadian province code, or UK or NZ, to a country name,
        ' and returns "" for anything else. Because the parameter is ByRef, the upper-casing below
        ' also changes the caller's variable. The arrays stay Nothing until the first call and are
        ' then kept for every later call.
        Static saStateAbbreviations() As String
        Static saCanadaProvinces() As String

        ' Null input, and any length other than exactly two, returns "" before any list is
        ' touched, so "N" or "NYC" never match here.
        If sTwoLetters Is Nothing Then Return ""
        If sTwoLetters.Length <> 2 Then Return ""

        ' Upper-casing makes the lookup case-insensitive against the upper-case lists; for example
        ' "qc" becomes "QC" and returns "Canada".
        sTwoLetters = sTwoLetters.ToUpper

        '       http://en.wikipedia.org/wiki/States_of_the_United_States
        '       http://en.wikipedia.org/wiki/Provinces_and_territories_of_Canada

        ' match whole word to USA state names but only abbreviations
        Static sStateAbbreviations As String = "AK" & "|" & "AL" & "|" & "AR" & "|" & "AZ" & "|" & "CA" & "|" & "CO" & "|" & "CT" & "|" & "DC" & "|" & "DE" & "|" & "FL" & "|" & "GA" & "|" & "HI" & "|" & "IA" & "|" & "ID" & "|" & "IL" & "|" &
                                    "IN" & "|" & "KS" & "|" & "KY" & "|" & "LA" & "|" & "MA" & "|" & "MD" & "|" & "ME" & "|" & "MI" & "|" & "MN" & "|" & "MO" & "|" & "MS" & "|" &
                                    "MT" & "|" & "NC" & "|" & "ND" & "|" & "NE" & "|" & "NH" & "|" & "NJ" & "|" & "NM" & "|" & "NV" & "|" & "NY" & "|" & "OH" & "|" & "OK" & "|" & "OR" & "|" & "PA" & "|" & "RI" & "|" &
                                    "SC" & "|" & "SD" & "|" & "TN" & "|" & "TX" & "|" & "UT" & "|" & "VA" & "|" & "VT" & "|" & "WA" & "|" & "WI" & "|" & "WV" & "|" & "WY"
        ' The split runs only on the first call. The entries are written in alphabetical order,
        ' and new codes should keep that order, since the lookup is handed them as a sorted array.
        If saStateAbbreviations Is Nothing Then saStateAbbreviations = sStateAbbreviations.Split("|"c)

        ' US codes are tried before Canadian ones. The two lists share no code, so this order only
        ' matters if an overlapping code is added.
        If modFind.i_FindStringPositionInSortedArray(sTwoLetters, saStateAbbreviations, 0, UBound(saStateAbbreviations)) >= 0 Then Return "USA"

        ' match whole word to Canada province names but only abbreviations
        Static sCanadaProvinces As String = "AB" & "|" & "BC" & "|" & "MB" & "|" & "NB" & "|" & "NS" & "|" & "NT" & "|" & "NU" & "|" & "ON" & "|" & "PE" & "|" & "QC" & "|" & "SK" & "|" & "YT"
        If saCanadaProvinces Is Nothing Then saCanadaProvinces = sCanadaProvinces.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sTwoLetters, saCanadaProvinces, 0, UBound(saCanadaProvinces)) >= 0 Then Return "Canada"

        ' Codes outside both lists are checked against these extra cases; any other code, such as
        ' "FR", falls through and returns "".
        Select Case sTwoLetters
            Case "UK" : Return "UK"
            Case "NZ" : Return "New Zealand"
        End Select


        Return ""
    End Function

    ' if sLocation contains a country name from http://en.wikipedia.org/wiki/List_of_sovereign_states return it without accents, otherwise return ""
    Public Function s_MatchCountryName(sName As String) As String
        ' Returns the list spelling of a country name, matched case-insensitively, or the country
        ' for one of the aliases below. Two parallel arrays hold each entry in its original form
        ' and its lower-case form at the same index, so a hit in the lower-case array gives the
        ' index of the spelling to return.
        Static saCountries() As String
        Static saCountriesLC() As String
        Dim iIndex As Integer

        If sName Is Nothing Then Return ""
        ' Names shorter than three characters return "", so two-letter input such as "uk" is left
        ' to s_MatchTwoLetterCodeToCountry.
        If sName.Length < 3 Then Return ""

        ' sName is ByVal here, so lower-casing changes only the local copy.
        sName = sName.ToLower

        '       http://en.wikipedia.org/wiki/List_of_sovereign_states

        Static sCountries As String = "Afghanistan" & "|" & "Albania" & "|" & "Algeria" & "|" & "American Samoa" & "|" & "Andorra" & "|" & "Angola" & "|" & "Anguilla" & "|" & "Antigua and Barbuda" & "|" & "Argentina" &
            "|" & "Armenia" & "|" & "Aruba" & "|" & "Australia" & "|" & "Austria" & "|" & "Azerbaijan" & "|" & "Bahamas" & "|" & "Bahrain" & "|" & "Bangladesh" & "|" & "Barbados" & "|" & "Belarus" & "|" & "Belgium" &
            "|" & "Belize" & "|" & "Benin" & "|" & "Bermuda" & "|" & "Bhutan" & "|" & "Bolivia" & "|" & "Bosnia and Herzegovina" & "|" & "Botswana" & "|" & "Brazil" & "|" & "British Virgin Islands" & "|" & "Brunei" &
            "|" & "Bulgaria" & "|" & "Burkina Faso" & "|" & "Burundi" & "|" & "Cambodia" & "|" & "Cameroon" & "|" & "Canada" & "|" & "Cape Verde" & "|" & "Caribbean Netherlands" & "|" & "Cayman Islands" & "|" & "Central African Republic" &
            "|" & "Chad" & "|" & "Channel Islands" & "|" & "Chile" & "|" & "China" & "|" & "Colombia" & "|" & "Comoros" & "|" & "Congo" & "|" & "Cook Islands" & "|" & "Costa Rica" & "|" & "Croatia" & "|" & "Cuba" &
            "|" & "Curaçao" & "|" & "Cyprus" & "|" & "Czech Republic" & "|" & "Denmark" & "|" & "Djibouti" & "|" & "Dominica" & "|" & "Dominican Republic" & "|" & "DR Congo" & "|" & "East Timor" & "|" & "Ecuador" &
            "|" & "Egypt" & "|" & "El Salvador" & "|" & "Equatorial Guinea" & "|" & "Eritrea" & "|" & "Estonia" & "|" & "Eswatini" & "|" & "Ethiopia" & "|" & "F.S. Micronesia" & "|" & "Falkland Islands" & "|" & "Faroe Islands" &
            "|" & "Fiji" & "|" & "Finland" & "|" & "France" & "|" & "French Guiana" & "|" & "French Polynesia" & "|" & "Gabon" & "|" & "Gambia" & "|" & "Georgia" & "|" & "Germany" & "|" & "Ghana" & "|" & "Gibraltar" &
            "|" & "Greece" & "|" & "Greenland" & "|" & "Grenada" & "|" & "Guadeloupe" & "|" & "Guam" & "|" & "Guatemala" & "|" & "Guinea" & "|" & "Guinea-Bissau" & "|" & "Guyana" & "|" & "Haiti" & "|" & "Honduras" &
            "|" & "Hong Kong" & "|" & "Hungary" & "|" & "Iceland" & "|" & "India" & "|" & "Indonesia" & "|" & "Iran" & "|" & "Iraq" & "|" & "Ireland" & "|" & "Isle of Man" & "|" & "Israel" & "|" & "Italy" & "|" & "Ivory Coast" &
            "|" & "Jamaica" & "|" & "Japan" & "|" & "Jordan" & "|" & "Kazakhstan" & "|" & "Kenya" & "|" & "Kiribati" & "|" & "Kuwait" & "|" & "Kyrgyzstan" & "|" & "Laos" & "|" & "Latvia" & "|" & "Lebanon" &
            "|" & "Lesotho" & "|" & "Liberia" & "|" & "Libya" & "|" & "Liechtenstein" & "|" & "Lithuania" & "|" & "Luxembourg" & "|" & "Macau" & "|" & "Madagascar" & "|" & "Malawi" & "|" & "Malaysia" & "|" & "Maldives" &
            "|" & "Mali" & "|" & "Malta" & "|" & "Marshall Islands" & "|" & "Martinique" & "|" & "Mauritania" & "|" & "Mauritius" & "|" & "Mayotte" & "|" & "Mexico" & "|" & "Moldova" & "|" & "Monaco" & "|" & "Mongolia" &
            "|" & "Montenegro" & "|" & "Montserrat" & "|" & "Morocco" & "|" & "Mozambique" & "|" & "Myanmar" & "|" & "Namibia" & "|" & "Nauru" & "|" & "Nepal" & "|" & "Netherlands" & "|" & "New Caledonia" & "|" & "New Zealand" &
            "|" & "Nicaragua" & "|" & "Niger" & "|" & "Nigeria" & "|" & "Niue" & "|" & "North Korea" & "|" & "North Macedonia" & "|" & "Northern Mariana Islands" & "|" & "Norway" & "|" & "Oman" & "|" & "Pakistan" & "|" & "Palau" &
            "|" & "Palestine" & "|" & "Panama" & "|" & "Papua New Guinea" & "|" & "Paraguay" & "|" & "Peru" & "|" & "Philippines" & "|" & "Poland" & "|" & "Portugal" & "|" & "Puerto Rico" & "|" & "Qatar" &
            "|" & "Romania" & "|" & "Russia" & "|" & "Rwanda" & "|" & "Réunion" & "|" & "Saint Helena" & "|" & "Saint Kitts and Nevis" & "|" & "Saint Lucia" & "|" & "Saint Pierre and Miquelon" & "|" & "Saint Vincent and the Grenadines" & "|" & "San Marino" &
            "|" & "Saudi Arabia" & "|" & "Senegal" & "|" & "Serbia" & "|" & "Seychelles" & "|" & "Sierra Leone" & "|" & "Singapore" & "|" & "Sint Maarten" & "|" & "Slovakia" & "|" & "Slovenia" &
            "|" & "Solomon Islands" & "|" & "Somalia" & "|" & "South Africa" & "|" & "South Korea" & "|" & "South Sudan" & "|" & "Spain" & "|" & "Sri Lanka" & "|" & "Sudan" & "|" & "Suriname" & "|" & "Sweden" &
            "|" & "Switzerland" & "|" & "Syria" & "|" & "São Tomé and Príncipe" & "|" & "Taiwan" & "|" & "Tajikistan" & "|" & "Tanzania" & "|" & "Thailand" & "|" & "Togo" & "|" & "Tokelau" & "|" & "Tonga" & "|" & "Trinidad and Tobago" & "|" & "Tunisia" &
            "|" & "Turkey" & "|" & "Turkmenistan" & "|" & "Turks and Caicos Islands" & "|" & "Tuvalu" & "|" & "U.S. Virgin Islands" & "|" & "Uganda" & "|" & "UK" & "|" & "Ukraine" & "|" & "United Arab Emirates" &
            "|" & "Uruguay" & "|" & "USA" & "|" & "Uzbekistan" & "|" & "Vanuatu" & "|" & "Vatican City" & "|" & "Venezuela" & "|" & "Vietnam" & "|" & "Wallis and Futuna" & "|" & "Western Sahara" & "|" & "Western Samoa" &
            "|" & "Yemen" & "|" & "Zambia" & "|" & "Zimbabwe"

        ' Both arrays are built together, so checking one of them for Nothing covers the other.
        If saCountries Is Nothing Then
            saCountries = sCountries.Split("|"c)
            ' Lower-casing the joined string before splitting keeps both arrays the same length
            ' and order, because ToLower neither adds nor removes the pipe separators.
            saCountriesLC = sCountries.ToLower.Split("|"c)
        End If

        ' Example: "france" is found in saCountriesLC, and the same index in saCountries returns
        ' "France".
        iIndex = modFind.i_FindStringPositionInSortedArray(sName, saCountriesLC, 0, UBound(saCountriesLC))
        If iIndex >= 0 Then Return saCountries(iIndex)

        ' These are alternative and native-language names that are not in the list. sName is
        ' already lower-case, so each Case has to be written in lower case to match.
        Select Case sName
            Case "u.s.a." : Return "USA"
            Case "united states" : Return "USA"
            Case "united states of america" : Return "USA"
            Case "the us of a" : Return "USA"
            Case "new england" : Return "USA"
            Case "united kingdom" : Return "UK"
            Case "england" : Return "UK"
            Case "wales" : Return "UK"
            Case "scotland" : Return "UK"
            Case "northern ireland" : Return "UK"
            Case "nederland" : Return "Netherlands"
            Case "the netherlands" : Return "Netherlands"
            Case "danmark" : Return "Denmark"
            Case "deutschland" : Return "Germany"
            Case "italia" : Return "Italy"
            Case "espana" : Return "Spain"
            Case "españa" : Return "Spain"
            Case "bhaarat" : Return "India"
            Case "भारत" : Return "India"
            Case "ਭਾਰਤ" : Return "India"
            Case "پاکستان" : Return "Pakistan"
            Case "ਪਾਕਿਸਤਾਨ" : Return "Pakistan"
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Returns the country for a US state, Canadian province or territory, UK county, Australian
    ''' state or German state name, matched case-insensitively, or "" if none matches. The lists are
    ''' checked in the order US, Canada, England and Wales, Scotland/Wales/Northern Ireland,
    ''' Australia, Germany, and the first hit wins.
    ''' </summary>
    Public Function s_MatchStateOrRegionName(sName As String) As String
        Static saStates() As String

        Static saProvinces() As String

        Static saUKCounties() As String

        Static saCountiesOfScotlandWalesAndNorthernIreland() As String

        Static saAustralianStates() As String

        Static saGermanStates() As String

        If sName Is Nothing Then Return ""
        ' As with country names, anything under three characters returns "" at once.
        If sName.Length < 3 Then Return ""

        sName = sName.ToLower

        '     http://www.50states.com/namelist.htm#.VPzOrmZWHSc
        Static sStates As String = "Alabama" & "|" & "Alaska" & "|" & "Arizona" & "|" & "Arkansas" & "|" & "California" & "|" & "Colorado" & "|" & "Connecticut" &
            "|" & "Delaware" & "|" & "District of Columbia" & "|" & "Florida" & "|" & "Georgia" & "|" & "Hawaii" & "|" & "Idaho" & "|" & "Illinois" & "|" & "Indiana" & "|" & "Iowa" &
            "|" & "Kansas" & "|" & "Kentucky" & "|" & "Louisiana" & "|" & "Maine" & "|" & "Maryland" &
            "|" & "Massachusetts" & "|" & "Michigan" & "|" & "Minnesota" & "|" & "Mississippi" & "|" & "Missouri" &
            "|" & "Montana" & "|" & "Nebraska" & "|" & "Nevada" & "|" & "New Hampshire" & "|" & "New Jersey" &
            "|" & "New Mexico" & "|" & "New York" & "|" & "North Carolina" & "|" & "North Dakota" & "|" & "Ohio" &
            "|" & "Oklahoma" & "|" & "Oregon" & "|" & "Pennsylvania" & "|" & "Rhode Island" & "|" & "South Carolina" &
            "|" & "South Dakota" & "|" & "Tennessee" & "|" & "Texas" & "|" & "Utah" & "|" & "Vermont" & "|" & "Virginia" & "|" & "Washington" &
            "|" & "West Virginia" & "|" & "Wisconsin" & "|" & "Wyoming"
        ' Only the lower-case form is kept, because the function returns a country and not the
        ' matched name.
        If saStates Is Nothing Then saStates = sStates.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saStates, 0, UBound(saStates)) >= 0 Then Return "USA"

        'http://www.parlatoday.com/pgs/provterr.asp?fontT=Bri
        Static sProvinces As String = "Alberta" & "|" & "British Columbia" & "|" & "Manitoba" & "|" & "New Brunswick" & "|" & "Newfoundland and Labrador" & "|" & "Northwest Territories" & "|" &
              "Nova Scotia" & "|" & "Nunavut" & "|" & "Ontario" & "|" & "Prince Edward Island" & "|" & "Quebec" & "|" & "Saskatchewan" & "|" & "Yukon"
        If saProvinces Is Nothing Then saProvinces = sProvinces.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saProvinces, 0, UBound(saProvinces)) >= 0 Then Return "Canada"

        'http://www.counties.wikinut.com/England-and-Wales/
        Static sUKCounties As String = "Avon" & "|" & "Bedfordshire" & "|" & "Berkshire" & "|" & "Buckinghamshire" & "|" & "Cambridgeshire" & "|" & "Cambridgeshire and Isle of Ely" & "|" & "Cheshire" & "|" &
           "City of Brighton and Hove" & "|" & "City of Bristol" & "|" & "City of London" & "|" & "Cleveland" & "|" & "Cornwall" & "|" & "County Durham" & "|" & "Cumberland" & "|" &
           "Cumbria" & "|" & "Derbyshire" & "|" & "Devon" & "|" & "Dorset" & "|" & "Durham" & "|" & "East Suffolk" & "|" & "East Sussex" & "|" & "Essex" & "|" & "Gloucestershire" & "|" &
           "Greater London" & "|" & "Greater Manchester" & "|" & "Hampshire" & "|" & "Hereford and Worcester" & "|" & "Herefordshire" & "|" & "Hertfordshire" & "|" & "Humberside" & "|" &
           "Huntingdon and Peterborough" & "|" & "Huntingdonshire" & "|" & "Isle of Ely" & "|" & "Isle of Wight" & "|" & "Kent" & "|" & "Lancashire" & "|" & "Leicestershire" & "|" &
           "Lincolnshire" & "|" & "London" & "|" & "Merseyside" & "|" & "Middlesex" & "|" & "Norfolk" & "|" & "North Humberside" & "|" & "North Yorkshire" & "|" & "Northamptonshire" & "|" &
           "Northumberland" & "|" & "Nottinghamshire" & "|" & "Oxfordshire" & "|" & "Peterborough" & "|" & "Rutland" & "|" & "Shropshire" & "|" & "Somerset" & "|" & "South Humberside" & "|" &
           "South Yorkshire" & "|" & "Staffordshire" & "|" & "Suffolk" & "|" & "Surrey" & "|" & "Sussex" & "|" & "Tyne and Wear" & "|" & "Warwickshire" & "|" & "West Midlands" & "|" &
           "West Suffolk" & "|" & "West Sussex" & "|" & "West Yorkshire" & "|" & "Westmorland" & "|" & "Wiltshire" & "|" & "Worcestershire" & "|" & "Yorkshire"
        If saUKCounties Is Nothing Then saUKCounties = sUKCounties.ToLower.Split("|"c)
        ' Gloucestershire and Middlesex have county towns outside the county boundaries and are too easily misinterpreted in their counties

        If modFind.i_FindStringPositionInSortedArray(sName, saUKCounties, 0, UBound(saUKCounties)) >= 0 Then Return "UK"

        ' Several entries join their words with ChrW(160), a non-breaking space, so they match
        ' only input that contains that same character. "angus (forfarshire)" typed with an
        ' ordinary space does not match, while "Moray (Elginshire)" is written with an ordinary
        ' space.
        Static sCountiesOfScotlandWalesAndNorthernIreland As String = "Aberdeenshire" & "|" & "Anglesey" & "|" & "Angus" & ChrW(160) & "(Forfarshire)" & "|" & "Antrim" & "|" & "Argyll" & "|" & "Armagh" & "|" & "Ayrshire" & "|" &
            "Banffshire" & "|" & "Berwickshire" & "|" & "Brecknockshire" & "|" & "Bute" & "|" & "Caernarfonshire" & "|" & "Caithness" & "|" & "Cardiganshire" & "|" & "Carmarthenshire" & "|" &
            "City of" & ChrW(160) & "Aberdeen" & "|" & "City of" & ChrW(160) & "Belfast" & "|" & "City of" & ChrW(160) & "Derry" & "|" & "City of" & ChrW(160) & "Dundee" & "|" & "City of" & ChrW(160) & "Edinburgh" & "|" & "City of" & ChrW(160) & "Glasgow" & "|" & "Clackmannanshire" & "|" &
            "Clwyd" & "|" & "Cromartyshire" & "|" & "Denbighshire" & "|" & "Down" & "|" & "Dumfriesshire" & "|" & "Dunbartonshire" & ChrW(160) & "(Dumbarton)" & "|" & "Dyfed" & "|" & "East Lothian" & ChrW(160) & "(Haddingtonshire)" & "|" &
            "Fermanagh" & "|" & "Fife" & "|" & "Flintshire" & "|" & "Glamorgan" & "|" & "Gwent" & "|" & "Gwynedd" & "|" & "Inverness-shire" & "|" & "Kincardineshire" & "|" & "Kinross-shire" & "|" &
            "Kirkcudbrightshire" & "|" & "Lanarkshire" & "|" & "Londonderry" & "|" & "Merionethshire" & "|" & "Mid Glamorgan" & "|" & "Midlothian" & ChrW(160) & "(County of Edinburgh)" & "|" & "Monmouthshire" & "|" &
            "Montgomeryshire" & "|" & "Moray (Elginshire)" & "|" & "Nairnshire" & "|" & "Orkney" & "|" & "Peeblesshire" & "|" & "Pembrokeshire" & "|" & "Perthshire" & "|" & "Powys" & "|" & "Radnorshire" & "|" &
            "Renfrewshire" & "|" & "Ross and Cromarty" & "|" & "Ross-shire" & "|" & "Roxburghshire" & "|" & "Selkirkshire" & "|" & "Shetland" & ChrW(160) & "(Zetland)" & "|" & "South Glamorgan" & "|" & "Stirlingshire" & "|" & "Sutherland" & "|" &
            "Tyrone" & "|" & "West Glamorgan" & "|" & "West Lothian" & "|" & "Wigtownshire" & "|" & "Wrexham"
        If saCountiesOfScotlandWalesAndNorthernIreland Is Nothing Then saCountiesOfScotlandWalesAndNorthernIreland = sCountiesOfScotlandWalesAndNorthernIreland.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saCountiesOfScotlandWalesAndNorthernIreland, 0, UBound(saCountiesOfScotlandWalesAndNorthernIreland)) >= 0 Then Return "UK"

        Static sAustralianStates As String = "New South Wales" & "|" & "Queensland" & "|" & "South Australia" & "|" & "Tasmania" & "|" & "Victoria" & "|" & "Western Australia"
        If saAustralianStates Is Nothing Then saAustralianStates = sAustralianStates.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saAustralianStates, 0, UBound(saAustralianStates)) >= 0 Then Return "Australia"

        ' English and German spellings are both listed, so "bayern" and "bavaria" both return
        ' "Germany". ToLower keeps the umlauts, so "thüringen" matches but "thuringen" does not.
        Static sGermanStates As String = "Baden-Württemberg" & "|" & "Bavaria" & "|" & "Bayern" & "|" & "Brandenburg" & "|" & "Hesse" & "|" & "Hessen" & "|" & "Lower Saxony" & "|" &
                    "Mecklenburg-Vorpommern" & "|" & "Niedersachsen" & "|" & "Nordrhein-Westfalen" & "|" & "North Rhine-Westphalia" & "|" & "Rheinland-Pfalz" & "|" & "Rhineland-Palatinate" & "|" &
                    "Saarland" & "|" & "Sachsen" & "|" & "Saxony" & "|" & "Schleswig-Holstein" & "|" & "Thuringia" & "|" & "Thüringen"
        If saGermanStates Is Nothing Then saGermanStates = sGermanStates.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saGermanStates, 0, UBound(saGermanStates)) >= 0 Then Return "Germany"


        Return ""
    End Function

    ''' <summary>
    ''' Returns the country of a listed city, matched case-insensitively, or "" if none matches. The
    ''' USA, Canada, UK, Australia and Germany lists are checked in that order, before the fixed
    ''' cases for other countries. A name in two lists takes the first, so "london", which is in
    ''' both the Canada and UK lists, returns "Canada".
    ''' </summary>
    Public Function s_MatchCityName(sName As String) As String
        Static saCitiesUSA() As String

        Static saCitiesCanada() As String

        Static saCitiesUK() As String

        Static saCitiesAustralia() As String

        Static saCitiesGermany() As String

        If sName Is Nothing Then Return ""
        If sName.Length < 3 Then Return ""

        sName = sName.ToLower


        '		USA
        '     http://en.wikipedia.org/wiki/List_of_cities_in_the_United_States
        '       metro areas http://en.wikipedia.org/wiki/List_of_United_States_cities_by_population
        '    http://www.citymayors.com/features/top_us_cities1.html


        Static sCitiesUSA As String = "Albuquerque" & "|" & "Anaheim" & "|" & "Anchorage" & "|" & "Arlington" & "|" & "Atlanta" & "|" & "Aurora" & "|" & "Austin" & "|" & "Bakersfield" & "|" & "Baltimore" & "|" & "Boston" & "|" &
            "Buffalo" & "|" & "Chandler" & "|" & "Charlotte" & "|" & "Chicago" & "|" & "Chula Vista" & "|" & "Cincinnati" & "|" & "Cleveland" & "|" & "Colorado Springs" & "|" & "Columbus" & "|" &
            "Corpus Christi" & "|" & "Dallas" & "|" & "Denver" & "|" & "Detroit" & "|" & "Durham" & "|" & "El Paso" & "|" & "Fort Wayne" & "|" & "Fort Worth" & "|" & "Fresno" & "|" &
            "Gilbert" & "|" & "Glendale" & "|" & "Greensboro" & "|" & "Henderson" & "|" & "Honolulu" & "|" & "Houston" & "|" & "Indianapolis" & "|" & "Irvine" & "|" & "Jacksonville" & "|" &
            "Jersey City" & "|" & "Kansas City" & "|" & "Laredo" & "|" & "Las Vegas" & "|" & "Lexington" & "|" & "Lincoln" & "|" & "Long Beach" & "|" & "Los Angeles" & "|" & "Louisville" & "|" &
            "Lubbock" & "|" & "Madison" & "|" & "Memphis" & "|" & "Mesa" & "|" & "Miami" & "|" & "Milwaukee" & "|" & "Minneapolis" & "|" & "Nashville" & "|" & "New Orleans" & "|" &
             "New York" & "|" & "New York City" & "|" & "Newark" & "|" & "North Las Vegas" & "|" & "NYC" & "|" & "Oakland" & "|" & "Oklahoma City" & "|" & "Omaha" & "|" & "Orlando" & "|" &
            "Philadelphia" & "|" & "Phoenix" & "|" & "Pittsburgh" & "|" & "Plano" & "|" & "Portland" & "|" & "Raleigh" & "|" & "Reno" & "|" & "Riverside" & "|" & "Sacramento" & "|" &
            "Saint Paul" & "|" & "San Antonio" & "|" & "San Diego" & "|" & "San Francisco" & "|" & "San Jose" & "|" & "Santa Ana" & "|" & "Scottsdale" & "|" & "Seattle" & "|" & "St. Louis" & "|" &
            "St. Petersburg" & "|" & "Stockton" & "|" & "Tampa" & "|" & "Toledo" & "|" & "Tucson" & "|" & "Tulsa" & "|" & "Virginia Beach" & "|" & "Washington" & "|" & "Wichita"
        ' Mesa appears in spanish text
        If saCitiesUSA Is Nothing Then saCitiesUSA = sCitiesUSA.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saCitiesUSA, 0, UBound(saCitiesUSA)) >= 0 Then Return "USA"

        '	Canada
        '     http://en.wikipedia.org/wiki/List_of_cities_in_Canada
        'http://www.citypopulation.de/Canada.html

        Static sCitiesCanada As String = "Brampton" & "|" & "Calgary" & "|" & "Edmonton" & "|" & "Halifax" & "|" & "Hamilton" & "|" & "Laval" & "|" & "London" & "|" &
           "Markham" & "|" & "Mississauga" & "|" & "Montreal" & "|" & "Ottawa" & "|" & "Quebec City" & "|" & "Surrey" & "|" & "Toronto" & "|" & "Vancouver" & "|" & "Winnipeg"
        If saCitiesCanada Is Nothing Then saCitiesCanada = sCitiesCanada.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saCitiesCanada, 0, UBound(saCitiesCanada)) >= 0 Then Return "Canada"

        '	UK
        '     http://cities.mongabay.com/unitedkingdom.html
        '     http://en.wikipedia.org/wiki/List_of_settlements_in_England_by_population
        'http://en.wikipedia.org/wiki/List_of_cities_in_the_United_Kingdom

        Static sCitiesUK As String = "Belfast" & "|" & "Birkenhead" & "|" & "Birmingham" & "|" & "Bradford" & "|" & "Bristol" & "|" & _
           "Cardiff" & "|" & "Coventry" & "|" & "Derby" & "|" & "Edinburgh" & "|" & "Glasgow" & "|" & _
           "Hull" & "|" & "Islington" & "|" & "Kingston upon Hull" & "|" & "Leeds" & "|" & "Leicester" & "|" & _
           "Liverpool" & "|" & "London" & "|" & "Luton" & "|" & "Manchester" & "|" & "Newport" & "|" & _
           "Nottingham" & "|" & "Plymouth" & "|" & "Preston" & "|" & "Reading" & "|" & _
           "Sheffield" & "|" & "Southend-on-Sea" & "|" & "Stoke-on-Trent" & "|" & "Sunderland" & "|" & "Swansea" & "|" & "Wolverhampton"
        ' Both "Hull" and "Kingston upon Hull" are listed, so either spelling returns "UK".
        If saCitiesUK Is Nothing Then saCitiesUK = sCitiesUK.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saCitiesUK, 0, UBound(saCitiesUK)) >= 0 Then Return "UK"


        'Australia
        'http://en.wikipedia.org/wiki/List_of_cities_in_Australia
        'http://en.wikipedia.org/wiki/List_of_urban_areas_in_Australia
        ' the words "Melbourne" & "|" & "Geelong" are also, used in the UK and 'Canberra–Queanbeyan' is the name used by the national statistics office
        Static sCitiesAustralia As String = "Adelaide" & "|" & "Brisbane" & "|" & "Canberra" & "|" & "Canberra–Queanbeyan" & "|" & "Geelong" & "|" & "Gold Coast" & "|" & "Melbourne" & "|" &
           "Newcastle–Maitland" & "|" & "Perth" & "|" & "Sunshine Coast" & "|" & "Sydney" & "|" & "Wollongong"
        ' The Canberra and Newcastle entries contain an en dash, not a hyphen, so
        ' "canberra-queanbeyan" typed with a hyphen matches neither of them.
        If saCitiesAustralia Is Nothing Then saCitiesAustralia = sCitiesAustralia.ToLower.Split("|"c)

        If modFind.i_FindStringPositionInSortedArray(sName, saCitiesAustralia, 0, UBound(saCitiesAustralia)) >= 0 Then Return "Australia"

        'Germany
        'http://en.wikipedia.org/wiki/List_of_cities_and_towns_in_Germany
        Static sCitiesGermany As String = "Aachen" & "|" & "Augsburg" & "|" & "Berlin" & "|" & "Bielefeld" & "|" & "Bochum" & "|" & "Bonn" & "|" & "Braunschweig" & "|" & "Bremen" & "|" &
           "Chemnitz" & "|" & "Cologne" & "|" & "Dortmund" & "|" & "Dresden" & "|" & "Duisburg" & "|" & "Düsseldorf" & "|" & "Erfurt" & "|" & "Essen" & "|" & "Frankfurt" & "|" & "Frankfurt am Main" & "|" & "Freiburg im Breisgau" & "|" & _
           "Gelsenkirchen" & "|" & "Halle" & "|" & "Hamburg" & "|" & "Hannover" & "|" & "Hanover" & "|" & "Karlsruhe" & "|" & _
           "Kiel" & "|" & "Krefeld" & "|" & "Köln" & "|" & "Leipzig" & "|" & "Lübeck" & "|" & _
           "Magdeburg" & "|" & "Mainz" & "|" & "Mannheim" & "|" & "Munich" & "|" & "Mönchengladbach" & "|" & "München" & "|" & "Münster" & "|" &
                 "Nuremberg" & "|" & "Nürnberg" & "|" & "Oberhausen" & "|" & "Rostock" & "|" & "Saale" & "|" & "Stuttgart" & "|" & "Wiesbaden" & "|" & "Wuppertal"
        ' English and German spellings are both listed, so "munich" and "münchen" both return
        ' "Germany".
        If saCitiesGermany Is Nothing Then saCitiesGermany = sCitiesGermany.ToLower.Split("|"c)
        If modFind.i_FindStringPositionInSortedArray(sName, saCitiesGermany, 0, UBound(saCitiesGermany)) >= 0 Then Return "Germany"


        ' Cities of other countries are matched by their exact lower-case text. The country names
        ' returned here are spelled as in s_MatchCountryName's list, so results stay consistent
        ' whichever matcher produced them.
        Select Case sName
            Case "tokyo" : Return "Japan"
            Case "osaka" : Return "Japan"
            Case "nagoya" : Return "Japan"
            Case "fukuoka" : Return "Japan"
            Case "delhi" : Return "India"
            Case "mumbai" : Return "India"
            Case "kolkata" : Return "India"
            Case "chennai" : Return "India"
            Case "hyderabad" : Return "India"
            Case "ahmedabad" : Return "India"
            Case "surat" : Return "India"
            Case "pune" : Return "India"
            Case "shanghai" : Return "China"
            Case "beijing" : Return "China"
            Case "chongqing" : Return "China"
            Case "tianjin" : Return "China"
            Case "guangzhou" : Return "China"
            Case "shenzhen" : Return "China"
            Case "chengdu" : Return "China"
            Case "nanjing" : Return "China"
            Case "wuhan" : Return "China"
            Case "xi'an" : Return "China"
            ' When reached through s_FindCountryInTwitterLocationField this case never sees "hong
            ' kong". s_MatchCountryName finds it in the country list first and returns "Hong
            ' Kong".
            Case "hong kong" : Return "China"
            Case "dongguan" : Return "China"
            Case "hangzhou" : Return "China"
            Case "foshan" : Return "China"
            Case "shenyang" : Return "China"
            Case "suzhou" : Return "China"
            Case "harbin" : Return "China"
            Case "qingdao" : Return "China"
            Case "dalian" : Return "China"
            Case "jinan" : Return "China"
            Case "sao paolo" : Return "Brazil"
            Case "são paolo" : Return "Brazil"
            Case "rio de janeiro" : Return "Brazil"
            Case "brasília" : Return "Brazil"
            Case "salvador" : Return "Brazil"
            Case "fortaleza" : Return "Brazil"
            Case "belo horizonte" : Return "Brazil"
            Case "mexico city" : Return "Mexico"
            Case "guadalajara" : Return "Mexico"
            Case "cairo" : Return "Egypt"
            Case "alexandria" : Return "Egypt"
            Case "dhaka" : Return "Bangladesh"
            Case "karachi" : Return "Pakistan"
            Case "lahore" : Return "Pakistan"
            Case "buenos aires" : Return "Argentina"
            Case "istanbul" : Return "Turkey"
            Case "manila" : Return "Philippines"
            Case "lagos" : Return "Nigeria"
            Case "kinshasa" : Return "DR Congo"
            Case "moscow" : Return "Russia"
            Case "saint petersburg" : Return "Russia"
            Case "paris" : Return "France"
            Case "bogota" : Return "Colombia"
            Case "jakarta" : Return "Indonesia"
            Case "lima" : Return "Peru"
            Case "bangkok" : Return "Thailand"
            Case "seoul" : Return "South Korea"
            Case "tehran" : Return "Iran"
            Case "ho chi minh city" : Return "Vietnam"
            Case "luanda" : Return "Angola"
            Case "kuala lumpur" : Return "Malaysia"
            Case "riyadh" : Return "Saudi Arabia"
            Case "baghdad" : Return "Iraq"
            Case "santiago" : Return "Chile"
            Case "madrid" : Return "Spain"
            Case "barcelona" : Return "Spain"
            Case "dar es salaam" : Return "Tanzania"
            Case "khartoum" : Return "Sudan"
            Case "johannesburg" : Return "South Africa"
            Case "yangon" : Return "Myanmar"
            Case "rome" : Return "Italy"
            Case "roma" : Return "Italy"
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Copies a tab-delimited file to sSaveFile and appends a Country column, filled by
    ''' s_FindCountryInTwitterLocationField from the zero-based column iLocationCol. The first line
    ''' is treated as a header. A row whose location yields no country is still written, with an
    ''' empty last column.
    ''' </summary>
    Public Sub AddCountryColToFile(ByRef sFilename As String, ByVal iLocationCol As Integer, ByRef sSaveFile As String)
        ' reads a tab delimited file and adds a column with the country if one is found in the twitter location field at iLocationCol
        Dim oFile As IO.StreamReader
        Dim oNewFile As IO.StreamWriter
        Dim sLine As String
        Dim sData() As String

        ' The reader is opened before the outer Try, so a failure to open it throws with nothing
        ' to close. Once it is open, the outer Finally closes it even if creating the writer
        ' fails.
        oFile = New IO.StreamReader(sFilename)
        Try
            oNewFile = New IO.StreamWriter(sSaveFile)
            ' The inner Finally closes the writer, which flushes what was written, before the
            ' outer Finally closes the reader.
            Try

                sLine = oFile.ReadLine
                ' For an empty input file the header and the loop are both skipped, leaving
                ' sSaveFile empty.
                If Not sLine Is Nothing Then
                    ' its a header row so save it with an extra column header
                    oNewFile.WriteLine(sLine & vbTab & "Country")
                    sLine = oFile.ReadLine
                End If

                ' Each remaining line is one data row; the loop ends when ReadLine returns Nothing
                ' at the end of the file.
                While Not sLine Is Nothing
                    sData = sLine.Split(vbTab)
                    ' UBound gives the last column index, so a row with columns 0 to 2 is kept
                    ' only when iLocationCol is 2 or less. Shorter rows are dropped, not written
                    ' without a country.
                    If Not UBound(sData) < iLocationCol Then
                        ' Surrounding double quotes are trimmed from the field, since a plain tab
                        ' split leaves quoted fields with their quotes.
                        oNewFile.WriteLine(sLine & vbTab & s_FindCountryInTwitterLocationField(sData(iLocationCol).Trim(""""c)))
                    End If

                    sLine = oFile.ReadLine
                End While

            Finally
                oNewFile.Close()
            End Try
        Finally
            oFile.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Returns a country for a free-text location, or "". It tries the part after the last
    ''' separator, then the last word of that part, and finally a few substrings of the whole text.
    ''' At each stage a two-letter part goes to the code matcher, and a longer one goes to country
    ''' names, then states and regions, then cities. The function name serves as the result variable
    ''' between the checks. Example: "Atlanta, Georgia" cuts to "Georgia", which hits the country
    ''' list before the US state list and returns "Georgia".
    ''' </summary>
    Public Function s_FindCountryInTwitterLocationField(ByRef sTwitterLocation As String) As String
        ' Is this a three or two letter country code?

        Dim iIndex As Integer
        Dim sLocation As String
        Dim sLowerCaseLocation As String


        If sTwitterLocation Is Nothing Then Return ""
        ' One-character text cannot match any list and returns "" at once.
        If sTwitterLocation.Length < 2 Then Return ""

        ' A comma is preferred over a slash, and a slash over a hyphen, and only the last one
        ' found counts: "Austin, TX" gives "TX" and then "USA". Hyphenated names are cut too, so
        ' "Stoke-on-Trent" is looked up as "Trent" and ends with "". A trailing separator, as in
        ' "Paris,", leaves an empty part that skips both length checks.
        iIndex = sTwitterLocation.LastIndexOf(",")
        If iIndex < 0 Then iIndex = sTwitterLocation.LastIndexOf("/")
        If iIndex < 0 Then iIndex = sTwitterLocation.LastIndexOf("-")
        If iIndex >= 0 Then
            sLocation = sTwitterLocation.Substring(iIndex + 1).Trim
        Else
            sLocation = sTwitterLocation.Trim
        End If

        ' s_MatchTwoLetterCodeToCountry upper-cases sLocation through its ByRef parameter; that
        ' changes only this local and not sTwitterLocation.
        If sLocation.Length = 2 Then
            s_FindCountryInTwitterLocationField = s_MatchTwoLetterCodeToCountry(sLocation)
            If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField
        End If


        ' Country names are tried before regions, and regions before cities, so "durham" returns
        ' "UK" from the county list rather than "USA" from the city list.
        If sLocation.Length > 2 Then
            s_FindCountryInTwitterLocationField = s_MatchCountryName(sLocation)
            If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField

            s_FindCountryInTwitterLocationField = s_MatchStateOrRegionName(sLocation)
            If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField

            s_FindCountryInTwitterLocationField = s_MatchCityName(sLocation)
            If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField
        End If

        ' does the final word match a country, state or city name?
        iIndex = sLocation.LastIndexOf(" ")
        ' Requiring iIndex > 0 skips text with no space. Example: "Dallas Texas" fails as a whole,
        ' then its last word "Texas" returns "USA".
        If iIndex > 0 Then
            ' Substring starts at the space itself, so Trim is needed to drop it before the length
            ' checks.
            sLocation = sLocation.Substring(iIndex).Trim
            If sLocation.Length = 2 Then
                s_FindCountryInTwitterLocationField = s_MatchTwoLetterCodeToCountry(sLocation)
                If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField
            End If

            If sLocation.Length > 2 Then
                s_FindCountryInTwitterLocationField = s_MatchCountryName(sLocation)
                If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField

                s_FindCountryInTwitterLocationField = s_MatchStateOrRegionName(sLocation)
                If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField

                s_FindCountryInTwitterLocationField = s_MatchCityName(sLocation)
                If s_FindCountryInTwitterLocationField <> "" Then Return s_FindCountryInTwitterLocationField
            End If
        End If

        ' none of the above, then
        ' special phrases
        sLowerCaseLocation = sTwitterLocation.ToLower.Trim
        ' The phrase search uses the whole original text, not the cut part, so "greater london
        ' area" returns "UK" after its whole text and its last word "area" have both failed. Text
        ' shorter than four characters after trimming is too short to contain any of the phrases,
        ' the shortest being "ohio".
        If sLowerCaseLocation.Length < 4 Then Return ""

        ' IndexOf matches anywhere, including inside longer words. The checks run in order, so
        ' text containing both "london" and "texas" returns "UK".
        If sLowerCaseLocation.IndexOf("london") >= 0 Then Return "UK"
        If sLowerCaseLocation.IndexOf("new york") >= 0 Then Return "USA"
        If sLowerCaseLocation.IndexOf("california") >= 0 Then Return "USA"
        If sLowerCaseLocation.IndexOf("san francisco") >= 0 Then Return "USA"
        If sLowerCaseLocation.IndexOf("texas") >= 0 Then Return "USA"
        If sLowerCaseLocation.IndexOf("florida") >= 0 Then Return "USA"
        If sLowerCaseLocation.IndexOf("illinois") >= 0 Then Return "USA"
        If sLowerCaseLocation.IndexOf("ohio") >= 0 Then Return "USA"

        Return ""
    End Function


End Module
