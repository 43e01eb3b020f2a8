Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports System.Math
Imports System.Collections.Generic
Imports System.Net.Mail

Partial Friend Class mdiMain
	Inherits System.Windows.Forms.Form

	'MDI Main parent form.
	'This module contains the main subroutines for carrying out various analyses.

    Private Sub AddCountryCodeToRawDataTweetFile(ByRef sRawTweetFileName As String, ByRef sTweetAndCountryFilename As String)
        Dim sUTCTimeZones As String
        Dim sCountries As String

        'I try to assign a country to a tweet based on its UTC time
        'zone. If there are multiple options I omit this.
        'HOWEVER, WON'T WORK BECAUSE CHINA HAS A LARGER NUMBER OF TIME ZONES
        '=====================================================================
        'UTC Offset	Major Cities
        '+1h	Berlin UTC+1
        '+2h	Athens	Istanbul	Jerusalem	Cairo
        '[the above do have unique time zones]
        '+3h	Moscow	Kuwait City	Riyadh	Nairobi
        '[these three are in the same time zone]
        '[Baghdad		      		   ]
        '[Have 3:30 time zone]		Tehran
        '[London has a unique time zone]
        '-4h	Ho Chi Minh City	Bangkok	Hanoi	Jakarta
        '-5h	Shanghai	Hong Kong	Beijing	Kuala Lumpur	Taipei	Singapore	Perth
        '-6h	Seoul	Tokyo	Osaka
        '-7h	Sydney	Melbourne
        '-8h	Auckland
        '-5h	New York	Toronto	Montgomery
        '-6h	Chicago	Mexico City	Winnipeg
        '-7h	Denver
        '-8h	Los Angeles	San Francisco	Seattle
        '-9h	Anchorage
        '-10h	Hawaii
        '-11	Pago Pago
        'With China having ten time zones this doesn't work because China is the biggest generator of English
        'language English after the US and UK!
        'I tried country equivalences, (Which is what we ended up using) but that didn't work either. USA ended up with 20 or so time zones
        'Now trying continent equivalences, but don't know how many time zones I'll discover!

        'Make a list of UTC types, followed by the time zone names by country
        sUTCTimeZones = "International Date Line West|Midway Island|American Samoa|Hawaii|Alaska|Pacific Time (US & Canada)|Tijuana|Mountain Time (US & Canada)|Arizona|Chihuahua|Mazatlan|Central Time (US & Canada)|Saskatchewan|Guadalajara|Mexico City|Monterrey|Central America|Eastern Time (US & Canada)|Indiana (East)|Bogota|Lima|Quito|Atlantic Time (Canada)|Caracas|La Paz|Santiago|Newfoundland|Brasilia|Buenos Aires|Montevideo|Georgetown|Greenland|Mid-Atlantic|Azores|Cape Verde Is.|Dublin|Edinburgh|Lisbon|London|Casablanca|Monrovia|UTC|Belgrade|Bratislava|Budapest|Ljubljana|Prague|Sarajevo|Skopje|Warsaw|Zagreb|Brussels|Copenhagen|Madrid|Paris|Amsterdam|Berlin|Bern|Rome|Stockholm|Vienna|West Central Africa|Bucharest|Cairo|Helsinki|Kyiv|Riga|Sofia|Tallinn|Vilnius|Athens|Istanbul|Minsk|Jerusalem|Harare|Pretoria|Kaliningrad|Moscow|St. Petersburg|Volgograd|Samara|Kuwait|Riyadh|Nairobi|Baghdad|Tehran|Abu Dhabi|Muscat|Baku|Tbilisi|Yerevan|Kabul|Ekaterinburg|Islamabad|Karachi|Tashkent|Chennai|Kolkata|Mumbai|New Delhi|Kathmandu|Astana|Dhaka|Sri Jayawardenepura|Almaty|Novosibirsk|Rangoon|Bangkok|Hanoi|Jakarta|Krasnoyarsk|Beijing|Chongqing|Hong Kong|Urumqi|Kuala Lumpur|Singapore|Taipei|Perth|Irkutsk|Ulaanbaatar|Seoul|Osaka|Sapporo|Tokyo|Yakutsk|Darwin|Adelaide|Canberra|Melbourne|Sydney|Brisbane|Hobart|Vladivostok|Guam|Port Moresby|Magadan|Srednekolymsk|Solomon Is.|New Caledonia|Fiji|Kamchatka|Marshall Is.|Auckland|Wellington|Nuku\'alofa|Tokelau Is.|Chatham Is.|Samoa" & _
            "Europe/Andorra|Asia/Dubai|Asia/Kabul|America/Antigua|America/Anguilla|Europe/Tirane|Asia/Yerevan|Africa/Luanda|Antarctica/McMurdo|Antarctica/Casey|Antarctica/Davis|Antarctica/DumontDUrville|Antarctica/Mawson|Antarctica/Palmer|Antarctica/Rothera|Antarctica/Syowa|Antarctica/Troll|Antarctica/Vostok|America/Argentina/Buenos_Aires|America/Argentina/Cordoba|America/Argentina/Salta|America/Argentina/Jujuy|America/Argentina/Tucuman|America/Argentina/Catamarca|America/Argentina/La_Rioja|America/Argentina/San_Juan|America/Argentina/Mendoza|America/Argentina/San_Luis|America/Argentina/Rio_Gallegos|America/Argentina/Ushuaia|Pacific/Pago_Pago|Europe/Vienna|Australia/Lord_Howe|Antarctica/Macquarie|Australia/Hobart|Australia/Currie|Australia/Melbourne|Australia/Sydney|Australia/Broken_Hill|Australia/Brisbane|Australia/Lindeman|Australia/Adelaide|Australia/Darwin|Australia/Perth|Australia/Eucla|America/Aruba|Europe/Mariehamn|Asia/Baku|Europe/Sarajevo|America/Barbados|Asia/Dhaka|Europe/Brussels|Africa/Ouagadougou|Europe/Sofia|Asia/Bahrain|Africa/Bujumbura|Africa/Porto-Novo|America/St_Barthelemy|Atlantic/Bermuda|Asia/Brunei|America/La_Paz|America/Kralendijk|America/Noronha|America/Belem|America/Fortaleza|America/Recife|America/Araguaina|America/Maceio|America/Bahia|America/Sao_Paulo|America/Campo_Grande|America/Cuiaba|America/Santarem|America/Porto_Velho|America/Boa_Vista|America/Manaus|America/Eirunepe|America/Rio_Branco|America/Nassau|Asia/Thimphu|Africa/Gaborone|Europe/Minsk|America/Belize|America/St_Johns|America/Halifax|America/Glace_Bay|America/Moncton|America/Goose_Bay|America/Blanc-Sablon|America/Toronto|America/Nipigon|America/Thunder_Bay|America/Iqaluit|America/Pangnirtung|America/Atikokan|America/Winnipeg|America/Rainy_River|America/Resolute|America/Rankin_Inlet|America/Regina|America/Swift_Current|America/Edmonton|America/Cambridge_Bay|America/Yellowknife|America/Inuvik|America/Creston|America/Dawson_Creek|America/Fort_Nelson|America/Vancouver|America/Whitehorse|America/Dawson|Indian/Cocos|Africa/Kinshasa|Africa/Lubumbashi|Africa/Bangui|Africa/Brazzaville|Europe/Zurich|Africa/Abidjan|Pacific/Rarotonga|America/Santiago|Pacific/Easter|Africa/Douala|Asia/Shanghai|Asia/Urumqi|America/Bogota|America/Costa_Rica|America/Havana|Atlantic/Cape_Verde|America/Curacao|Indian/Christmas|Asia/Nicosia|Asia/Famagusta|Europe/Prague|Europe/Berlin|Europe/Busingen|Africa/Djibouti|Europe/Copenhagen|America/Dominica|America/Santo_Domingo|Africa/Algiers|America/Guayaquil|Pacific/Galapagos|Europe/Tallinn|Africa/Cairo|Africa/El_Aaiun|Africa/Asmara|Europe/Madrid|Africa/Ceuta|Atlantic/Canary|Africa/Addis_Ababa|Europe/Helsinki|Pacific/Fiji|Atlantic/Stanley|Pacific/Chuuk|Pacific/Pohnpei|Pacific/Kosrae|Atlantic/Faroe|Europe/Paris|Africa/Libreville|Europe/London|America/Grenada|Asia/Tbilisi|America/Cayenne|Europe/Guernsey|Africa/Accra|Europe/Gibraltar|America/Godthab|America/Danmarkshavn|America/Scoresbysund|America/Thule|Africa/Banjul|Africa/Conakry|America/Guadeloupe|Africa/Malabo|Europe/Athens|Atlantic/South_Georgia|America/Guatemala|Pacific/Guam|Africa/Bissau|America/Guyana|Asia/Hong_Kong|America/Tegucigalpa|Europe/Zagreb|America/Port-au-Prince|Europe/Budapest|Asia/Jakarta|Asia/Pontianak|Asia/Makassar|Asia/Jayapura|Europe/Dublin|Asia/Jerusalem|Europe/Isle_of_Man|Asia/Kolkata|Indian/Chagos|Asia/Baghdad|Asia/Tehran|Atlantic/Reykjavik|Europe/Rome|Europe/Jersey|America/Jamaica|Asia/Amman|Asia/Tokyo|Africa/Nairobi|Asia/Bishkek|Asia/Phnom_Penh|Pacific/Tarawa|Pacific/Enderbury|Pacific/Kiritimati|Indian/Comoro|America/St_Kitts|Asia/Pyongyang|Asia/Seoul|Asia/Kuwait|America/Cayman|Asia/Almaty|Asia/Qyzylorda|Asia/Aqtobe|Asia/Aqtau|Asia/Atyrau|Asia/Oral|Asia/Vientiane|Asia/Beirut|America/St_Lucia|Europe/Vaduz|Asia/Colombo|Africa/Monrovia|Africa/Maseru|Europe/Vilnius|Europe/Luxembourg|Europe/Riga|Africa/Tripoli|Africa/Casablanca|Europe/Monaco|Europe/Chisinau|Europe/Podgorica|America/Marigot|Indian/Antananarivo|Pacific/Majuro|Pacific/Kwajalein|Europe/Skopje|Africa/Bamako|Asia/Yangon|Asia/Ulaanbaatar|Asia/Hovd|Asia/Choibalsan|Asia/Macau|Pacific/Saipan|America/Martinique|Africa/Nouakchott|America/Montserrat|Europe/Malta|Indian/Mauritius|Indian/Maldives|Africa/Blantyre|America/Mexico_City|America/Cancun|America/Merida|America/Monterrey|America/Matamoros|America/Mazatlan|America/Chihuahua|America/Ojinaga|America/Hermosillo|America/Tijuana|America/Bahia_Banderas|Asia/Kuala_Lumpur|Asia/Kuching|Africa/Maputo|Africa/Windhoek|Pacific/Noumea|Africa/Niamey|Pacific/Norfolk|Africa/Lagos|America/Managua|Europe/Amsterdam|Europe/Oslo|Asia/Kathmandu|Pacific/Nauru|Pacific/Niue|Pacific/Auckland|Pacific/Chatham|Asia/Muscat|America/Panama|America/Lima|Pacific/Tahiti|Pacific/Marquesas|Pacific/Gambier|Pacific/Port_Moresby|Pacific/Bougainville|Asia/Manila|Asia/Karachi|Europe/Warsaw|America/Miquelon|Pacific/Pitcairn|America/Puerto_Rico|Asia/Gaza|Asia/Hebron|Europe/Lisbon|Atlantic/Madeira|Atlantic/Azores|Pacific/Palau|America/Asuncion|Asia/Qatar|Indian/Reunion|Europe/Bucharest|Europe/Belgrade|Europe/Kaliningrad|Europe/Moscow|Europe/Simferopol|Europe/Volgograd|Europe/Kirov|Europe/Astrakhan|Europe/Saratov|Europe/Ulyanovsk|Europe/Samara|Asia/Yekaterinburg|Asia/Omsk|Asia/Novosibirsk|Asia/Barnaul|Asia/Tomsk|Asia/Novokuznetsk|Asia/Krasnoyarsk|Asia/Irkutsk|Asia/Chita|Asia/Yakutsk|Asia/Khandyga|Asia/Vladivostok|Asia/Ust-Nera|Asia/Magadan|Asia/Sakhalin|Asia/Srednekolymsk|Asia/Kamchatka|Asia/Anadyr|Africa/Kigali|Asia/Riyadh|Pacific/Guadalcanal|Indian/Mahe|Africa/Khartoum|Europe/Stockholm|Asia/Singapore|Atlantic/St_Helena|Europe/Ljubljana|Arctic/Longyearbyen|Europe/Bratislava|Africa/Freetown|Europe/San_Marino|Africa/Dakar|Africa/Mogadishu|America/Paramaribo|Africa/Juba|Africa/Sao_Tome|America/El_Salvador|America/Lower_Princes|Asia/Damascus|Africa/Mbabane|America/Grand_Turk|Africa/Ndjamena|Indian/Kerguelen|Africa/Lome|Asia/Bangkok|Asia/Dushanbe|Pacific/Fakaofo|Asia/Dili|Asia/Ashgabat|Africa/Tunis|Pacific/Tongatapu|Europe/Istanbul|America/Port_of_Spain|Pacific/Funafuti|Asia/Taipei|Africa/Dar_es_Salaam|Europe/Kiev|Europe/Uzhgorod|Europe/Zaporozhye|Africa/Kampala|Pacific/Johnston|Pacific/Midway|Pacific/Wake|America/New_York|America/Detroit|America/Kentucky/Louisville|America/Kentucky/Monticello|America/Indiana/Indianapolis|America/Indiana/Vincennes|America/Indiana/Winamac|America/Indiana/Marengo|America/Indiana/Petersburg|America/Indiana/Vevay|America/Chicago|America/Indiana/Tell_City|America/Indiana/Knox|America/Menominee|America/North_Dakota/Center|America/North_Dakota/New_Salem|America/North_Dakota/Beulah|America/Denver|America/Boise|America/Phoenix|America/Los_Angeles|America/Anchorage|America/Juneau|America/Sitka|America/Metlakatla|America/Yakutat|America/Nome|America/Adak|Pacific/Honolulu|America/Montevideo|Asia/Samarkand|Asia/Tashkent|Europe/Vatican|America/St_Vincent|America/Caracas|America/Tortola|America/St_Thomas|Asia/Ho_Chi_Minh|Pacific/Efate|Pacific/Wallis|Pacific/Apia|Asia/Aden|Indian/Mayotte|Africa/Johannesburg|Africa/Lusaka|Africa/Harare"

        sCountries = "United States Minor Outlying Islands|United States Minor Outlying Islands|American Samoa|United States|United States|United States|Mexico|United States|United States|Mexico|Mexico|United States|Canada|Mexico|Mexico|Mexico|Guatemala|United States|United States|Colombia|Peru|Peru|Canada|Venezuela|Bolivia|Chile|Canada|Brazil|Argentina|Uruguay|Guyana|Greenland|South Georgia and the South Sandwich Islands|Portugal|Cape Verde|Ireland|United Kingdom|Portugal|United Kingdom|Morocco|Liberia|#N/A|Serbia|Slovakia|Hungary|Slovenia|Czech Republic|Bosnia and Herzegovina|Macedonia|Poland|Croatia|Belgium|Denmark|Spain|France|Netherlands|Germany|Germany|Italy|Sweden|Austria|Algeria|Romania|Egypt|Finland|Ukraine|Latvia|Bulgaria|Estonia|Lithuania|Greece|Turkey|Belarus|Israel|Zimbabwe|South Africa|Russia|Russia|Russia|Russia|Russia|Kuwait|Saudi Arabia|Kenya|Iraq|Iran|Oman|Oman|Azerbaijan|Georgia|Armenia|Afghanistan|Russia|Pakistan|Pakistan|Uzbekistan|India|India|India|India|Nepal|Bangladesh|Bangladesh|Sri Lanka|Kazakhstan|Russia|Myanmar|Thailand|Thailand|Indonesia|Russia|China|#N/A|Hong Kong|China|Malaysia|Singapore|Taiwan|Australia|Russia|Mongolia|South Korea|Japan|Japan|Japan|Russia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Russia|Guam|Papua New Guinea|Russia|Russia|Solomon Islands|New Caledonia|Fiji|Russia|Marshall Islands|New Zealand|New Zealand|Tonga|Tokelau|New Zealand|Samoa" & _
            "Andorra|United Arab Emirates|Afghanistan|Antigua and Barbuda|Anguilla|Albania|Armenia|Angola|Antarctica|Antarctica|Antarctica|Antarctica|Antarctica|Antarctica|Antarctica|Antarctica|Antarctica|Antarctica|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|Argentina|American Samoa|Austria|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Australia|Aruba|Aland Islands|Azerbaijan|Bosnia and Herzegovina|Barbados|Bangladesh|Belgium|Burkina Faso|Bulgaria|Bahrain|Burundi|Benin|Saint Barthélemy|Bermuda|Brunei|Bolivia|Bonaire|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Brazil|Bahamas|Bhutan|Botswana|Belarus|Belize|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Canada|Cocos Islands|Democratic Republic of the Congo|Democratic Republic of the Congo|Central African Republic|Republic of the Congo|Switzerland|Ivory Coast|Cook Islands|Chile|Chile|Cameroon|China|China|Colombia|Costa Rica|Cuba|Cape Verde|Curaçao|Christmas Island|Cyprus|Cyprus|Czech Republic|Germany|Germany|Djibouti|Denmark|Dominica|Dominican Republic|Algeria|Ecuador|Ecuador|Estonia|Egypt|Western Sahara|Eritrea|Spain|Spain|Spain|Ethiopia|Finland|Fiji|Falkland Islands|Micronesia|Micronesia|Micronesia|Faroe Islands|France|Gabon|United Kingdom|Grenada|Georgia|French Guiana|Guernsey|Ghana|Gibraltar|Greenland|Greenland|Greenland|Greenland|Gambia|Guinea|Guadeloupe|Equatorial Guinea|Greece|South Georgia and the South Sandwich Islands|Guatemala|Guam|Guinea-Bissau|Guyana|Hong Kong|Honduras|Croatia|Haiti|Hungary|Indonesia|Indonesia|Indonesia|Indonesia|Ireland|Israel|Isle of Man|India|British Indian Ocean Territory|Iraq|Iran|Iceland|Italy|Jersey|Jamaica|Jordan|Japan|Kenya|Kyrgyzstan|Cambodia|Kiribati|Kiribati|Kiribati|Comoros|Saint Kitts and Nevis|North Korea|South Korea|Kuwait|Cayman Islands|Kazakhstan|Kazakhstan|Kazakhstan|Kazakhstan|Kazakhstan|Kazakhstan|Laos|Lebanon|Saint Lucia|Liechtenstein|Sri Lanka|Liberia|Lesotho|Lithuania|Luxembourg|Latvia|Libya|Morocco|Monaco|Moldova|Montenegro|Saint Martin|Madagascar|Marshall Islands|Marshall Islands|Macedonia|Mali|Myanmar|Mongolia|Mongolia|Mongolia|Macao|Northern Mariana Islands|Martinique|Mauritania|Montserrat|Malta|Mauritius|Maldives|Malawi|Mexico|Mexico|Mexico|Mexico|Mexico|Mexico|Mexico|Mexico|Mexico|Mexico|Mexico|Malaysia|Malaysia|Mozambique|Namibia|New Caledonia|Niger|Norfolk Island|Nigeria|Nicaragua|Netherlands|Norway|Nepal|Nauru|Niue|New Zealand|New Zealand|Oman|Panama|Peru|French Polynesia|French Polynesia|French Polynesia|Papua New Guinea|Papua New Guinea|Philippines|Pakistan|Poland|Saint Pierre and Miquelon|Pitcairn|Puerto Rico|Palestinian Territory|Palestinian Territory|Portugal|Portugal|Portugal|Palau|Paraguay|Qatar|Reunion|Romania|Serbia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Russia|Rwanda|Saudi Arabia|Solomon Islands|Seychelles|Sudan|Sweden|Singapore|Saint Helena|Slovenia|Svalbard and Jan Mayen|Slovakia|Sierra Leone|San Marino|Senegal|Somalia|Suriname|South Sudan|Sao Tome and Principe|El Salvador|Sint Maarten|Syria|Swaziland|Turks and Caicos Islands|Chad|French Southern Territories|Togo|Thailand|Tajikistan|Tokelau|East Timor|Turkmenistan|Tunisia|Tonga|Turkey|Trinidad and Tobago|Tuvalu|Taiwan|Tanzania|Ukraine|Ukraine|Ukraine|Uganda|United States Minor Outlying Islands|United States Minor Outlying Islands|United States Minor Outlying Islands|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|United States|Uruguay|Uzbekistan|Uzbekistan|Vatican|Saint Vincent and the Grenadines|Venezuela|British Virgin Islands|U.S. Virgin Islands|Vietnam|Vanuatu|Wallis and Futuna|Samoa|Yemen|Mayotte|South Africa|Zambia|Zimbabwe"

        'Split the strings into arrays. The countries list is parallel to the UTC list
        Dim sUTC() As String = sUTCTimeZones.Split("|")
        ' sCountry is read at the index of the matching sUTC entry, so both lists must keep the
        ' same order and sCountry must have at least as many entries as sUTC.
        Dim sCountry() As String = sCountries.Split("|")

        Dim oRRawTweetFile As New StreamReader(sRawTweetFileName)
        ' Opening the writer with just a path overwrites any existing file of that name.
        Dim oWTweetCountryFile As New StreamWriter(sTweetAndCountryFilename)
        Dim sRawTweetData As String = oRRawTweetFile.ReadLine()
        ' The first line is treated as the header and always gets the new column name. For an
        ' empty input file the output holds only a tab and the column name.
        oWTweetCountryFile.WriteLine(sRawTweetData & vbTab & "TimeZoneCountry")
        ' The next line is read only when a header existed, so an empty file never enters the
        ' loop.
        If Not sRawTweetData Is Nothing Then sRawTweetData = oRRawTweetFile.ReadLine()
        Do Until sRawTweetData Is Nothing
            Dim sEachLineArray() As String = sRawTweetData.Split(vbTab)
            Dim iCount As Integer
            Dim iPos As Integer
            Dim bFound As Boolean = False
            ' Rows with fewer than 12 tab-separated fields are skipped without being written, so
            ' the output can have fewer rows than the input.
            If UBound(sEachLineArray) >= 11 Then
                iPos = sEachLineArray(11).IndexOf("/")
                If iPos >= 0 AndAlso Array.IndexOf(sUTC, sEachLineArray(11)) < 0 Then
                    ' A zone that is not in the list as it stands keeps only the text after the
                    ' first slash, so "Asia/Chongqing" becomes "Chongqing", and a zone with no
                    ' slash is matched as it stands.
                    sEachLineArray(11) = sEachLineArray(11).Substring(iPos + 1)
                End If
                For iCount = 0 To UBound(sUTC)
                    If sUTC(iCount) = sEachLineArray(11) Then
                        'Country found
                        oWTweetCountryFile.WriteLine(sRawTweetData & vbTab & sCountry(iCount))
                        bFound = True
                        ' The first match wins, so if a zone name appears twice in the list, the
                        ' country at its earliest position is used.
                        Exit For
                    End If
                Next iCount
                If bFound = False Then
                    ' An unmatched zone is written as the country, after any slash stripping, so
                    ' this column can hold either country names or zone text. An empty zone field
                    ' gives an empty column.
                    oWTweetCountryFile.WriteLine(sRawTweetData & vbTab & sEachLineArray(11))
                End If
            End If
            sRawTweetData = oRRawTweetFile.ReadLine()
        Loop
        oRRawTweetFile.Close()
        oWTweetCountryFile.Close()

    End Sub
    Private Sub mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTwitterCreateNetworkFromAtUserTweetsSpecifiedUsers.Click
        Dim iSampled As Integer, iMaxUsers As Integer 'Maximum permitted users in network
        Dim sInputFileName As String
        ofdOpenFile.Title = "Select a list of tweeters, one per line, with or without @ at the start"
        ofdOpenFile.Filter = "Text (*.txt)|*.txt"
        If ofdOpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            ' Cancelling the dialog ends the command after the message, and no network is built.
            MsgBox("A file is needed. Please try again.")
            Exit Sub
        Else
            sInputFileName = ofdOpenFile.FileName
        End If

        ' The value passed as the sampled count is one more than the count that i_CountLinesInFile
        ' returns for the chosen file.
        iSampled = i_CountLinesInFile(sInputFileName, False) + 1
        '    5 - Sample tweeters: SAMPLED  (one per row) -> node, edge list (from tweeter to at-tweeted user) -> node list for sampled tweeters
        '    (Here left out - simply pick all) -SAMPLING: users who are @-ed by the sampled users according to their tweets. Other @-ed users are gathered according to the SAMPLEDUSERFRACTION
        '    6 - Get @ Users' details -> node list for sampled users, exclude those who have not yet been found and ignore edges entered by sampled tweeters to non-sampled @ users.

        'OK, have the list of names. Let's work on it!
        iMaxUsers = 5
        CreateNetworkFromAtUserTweets(iMaxUsers, iSampled, sInputFileName)

    End Sub
    Private Sub mnuTwitterCreateNetworkFromAtUserTweetsAllUsers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTwitterCreateNetworkFromAtUserTweetsAllUsers.Click
        'Num users  iSampled = userlist.count  in network
        'iMaxUsers Users to show.  Usually same as above,but could be more, full reduced user network
        'iWhetherToTruncateUsers.  1 = most used,  0 = random,  2 = grab 141 around an individual list, 
        'TwjitterNetworkKn.  This is a setting variable.

        CreateNetworkFromAtUserTweets(6, 100000, "")
    End Sub

    Private Sub mnuMakeNetworkOfPostSimilarityBetweenLabels_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMakeNetworkOfPostSimilarityBetweenLabels.Click
        'Make a network of the similarity of polarity within labels
        'Use a low similarity threshold of 0.01. So if you increase it in Mozdeh you get fewer edges.
        Dim sTermList As String, sTerms() As String
        'Start with getting a list of terms from the user
        Dim sMessage As String = "Enter a space or comma-separated list of terms to make the network from, or leave blank to use all terms."
        sMessage = sMessage & vbCrLf & "Similarity between labels will be based on the cosine similarity between labels on the basis of the number of posts for each label that contain the listed terms."
        ' InputBox returns an empty string on Cancel, so cancelling is handled the same as leaving
        ' the box blank.
        sTermList = InputBox(sMessage)
        ' Any comma switches to comma mode, where every space is removed, so "new york, london"
        ' becomes the two terms "newyork" and "london".
        If sTermList.IndexOf(",") >= 0 Then
            If sTermList.IndexOf(" ") >= 0 Then
                sTermList = sTermList.Replace(" ", "")
            End If
            ' Leading and trailing commas are removed, so " , ," ends up empty and is treated as a
            ' blank entry, which means all terms.
            sTermList = sTermList.Trim(",")
            If sTermList <> "" Then
                sTerms = sTermList.Split(",")
                If UBound(sTerms) < 0 Then
                    MsgBox("Giving up. No terms found in list: " & sTermList)
                    Exit Sub
                End If
            End If
        Else
            sTermList = sTermList.Trim()
            sTermList = sTermList.Replace("  ", " ")
            ' The two passes reduce runs of up to four spaces to one. For example, four spaces
            ' become two, then one.
            sTermList = sTermList.Replace("  ", " ")
            ' When the list is blank, sTerms is never assigned and stays Nothing. The frequency
            ' limits asked for below then bound the network instead.
            If sTermList <> "" Then
                sTerms = sTermList.Split(" ")
                If UBound(sTerms) < 0 Then
                    MsgBox("Giving up. No terms found in list: " & sTermList)
                    Exit Sub
                End If
            End If
        End If


        'If the user has just pressed Enter (i.e. has left sTermList empty) then we need some value limits
        'Otherwise the network might be huge.
        Dim iMaxTermFrequency As Integer = 10000000, iMinTermFrequency As Integer = 2
        If sTermList = "" Then
            ' Val gives 0 for a cancelled or non-numeric entry, so a cancelled maximum sets the
            ' limit to 0.
            iMaxTermFrequency = Val(InputBox("Enter the MAXimum term frequency: more common words are ignored", "", "10000"))
            iMinTermFrequency = Val(InputBox("Enter the MINimum term frequency: Rarer words are ignored: (this speeds up the algorithm a lot):", "", "2"))
            ' A minimum below 2 ends the command without a message. This includes a cancelled
            ' prompt, since Val gives 0 for it.
            If iMinTermFrequency < 2 Then
                'Then we may make an enormous network. Give up
                Exit Sub
            End If
        End If

        'Now get the list of labels to work with
        Dim sLabelList As String = ""
        sLabelList = InputBox("Enter list of post labels to make network from - leave blank to make it from all labels. Separate labels by ~ characters", , sLabelList).Trim()
        Dim sLabels() As String, iLabels As Integer
        Dim sTempLabels() As String, iTempLabelCount() As Integer, iTempLabelIndex() As Integer, iTempLabelFrequency() As Integer, iTempLabels As Integer
        If sLabelList = "" Then
            'No labels specified. Take a random sample. This is the most common approach.
            '1. Get all labels.
            '2. Put them into frequency order in terms of numbers of posts in the project.
            '3. Take the top N of them if specified so all the labels are covered.
            '4. Use the reduced trie to get at the label numbers.
            Dim iMaxLabels As Integer = Val(InputBox("Enter the maximum number of labels to use, or 0 to use all. The most common labels will be selected", , "0"))

            'Results come back in reverse frequency order but fine with this for now
            GetTrieOfLabelsInProjectAndFrequencies(sTempLabels, iTempLabelCount, iTempLabelIndex, iTempLabelFrequency, iTempLabels)

            ' These arrays are indexed 1 to iTempLabels. Index 0 is allocated but never used.
            Dim iRank(iTempLabels) As Integer, sRankedLabels(iTempLabels) As String
            For iLabels = 1 To iTempLabels
                iRank(iLabels) = iLabels
            Next
            'Sort in frequency order
            QuickSortNumbersDescendingViaIndex(iTempLabelFrequency, iRank, 1, iTempLabels)
            'Copy the ranked labels to a new string array
            For iLabels = 1 To iTempLabels
                ' The top iMaxLabels entries are the most frequent labels only if the sort leaves
                ' iRank in descending frequency order. sRankedLabels(i) is the label that iRank(i)
                ' points to.
                sRankedLabels(iLabels) = sTempLabels(iRank(iLabels))
            Next
            'Now copy the desired frequency labels into an array
            If iMaxLabels > 0 And iMaxLabels < iTempLabels Then
                'Reduce the number of temporary labels to use. We'll get a trie from them next,
                'Then ignore the part of the trie we don't want to use
                iTempLabels = iMaxLabels
            Else
                ' A value of 0, or a value at or above the number of labels, uses every label.
                ' This includes a cancelled prompt, since Val gives 0.
                iMaxLabels = iTempLabels
            End If
            ' For ranked labels "a", "b", "c" with iMaxLabels = 2, the list becomes "a~b". This
            ' string is then handled the same way as a list typed by the user.
            MakePipeSeparatedListOfArrayContents(sRankedLabels, "~", 1, iMaxLabels, sLabelList)

            'Now we want to reduce the trie to just the labels of interest.
            'Use the trie position function.

            iTempLabels = 0
        End If
        sLabels = sLabelList.Split("~")
        ' At least two "~"-separated entries are needed. The check counts entries, not distinct
        ' labels, so "a~a" passes.
        If UBound(sLabels) < 1 Then
            MsgBox("At least two different labels are needed to create label similarity network!")
            Exit Sub
        End If


        ' ReDim without Preserve throws away the whole-project label arrays read earlier.
        ' iTempLabels is 0 here on both paths, either by default or from the reset above, so the
        ' arrays are refilled from the chosen labels only.
        ReDim sTempLabels(UBound(sLabels) + 1), iTempLabelCount(UBound(sLabels) + 1), iTempLabelIndex(UBound(sLabels) + 1)
        For iLabels = 0 To UBound(sLabels)
            Trie.i_GetTriePositionForString(sLabels(iLabels), sTempLabels, iTempLabelCount, iTempLabelIndex, iTempLabels, False)
        Next

        'Define a file for the network
        Dim sOldFilter As String = sfdSaveFile.Filter
        sfdSaveFile.Filter = "Pajek network (*.net)|*.net"
        sfdSaveFile.Title = "Enter filename for saved network"
        ' The suggested name embeds the label count and the term list. A blank term list gives
        ' "labelnetwork<count>.net". In space mode the spaces stay in the name.
        sfdSaveFile.FileName = sgReportsFolder & "\labelnetwork" & iTempLabels & sTermList & ".net"
        If sfdSaveFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            'Cancel
            sfdSaveFile.Filter = sOldFilter
            Exit Sub
        End If

        sfdSaveFile.Filter = sOldFilter
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "Working..."
        ' Lets the wait cursor and title repaint before the long call below blocks the interface
        ' thread.
        System.Windows.Forms.Application.DoEvents()

        MakeNetworkOfPostSimilarityBetweenLabelsFast(sTerms, iMinTermFrequency, iMaxTermFrequency, sTempLabels, iTempLabelCount, iTempLabelIndex, iTempLabels, sfdSaveFile.FileName, Me)

        Me.Cursor = Cursors.Default
        ' The window title reports where the network was saved. It stays until something else
        ' changes it.
        Me.Text = "Blue nodes have mainly male commenters. Red nodes have mainly female commenters. Results in " & sfdSaveFile.FileName

    End Sub

    ''' <summary>
    ''' The separator is a parameter, so the "Pipe" in the name does not fix the character. The
    ''' label code above uses "~".
    ''' </summary>
    Public Sub MakePipeSeparatedListOfArrayContents(ByRef sArray() As String, ByRef sSeparator As String, ByVal iFirst As Integer, ByVal iLast As Integer, ByRef sListString As String)
        'Takes an existing string array and returns a separated list of its items, starting at iFirst and ending at iLast, inclusive
        If iLast < iFirst Then
            sListString = ""
            Exit Sub
        End If
        ' 10000 is only the starting capacity. The builder grows past it when longer lists need
        ' more room.
        Dim sbListString As New System.Text.StringBuilder(10000)
        ' Writing the first item before the loop puts separators only between items. Items 1 to 3
        ' of {"a","b","c"} with "~" give "a~b~c", with no trailing "~".
        sbListString.Append(sArray(iFirst))
        Dim iCount As Integer
        For iCount = iFirst + 1 To iLast
            sbListString.Append(sSeparator)
            sbListString.Append(sArray(iCount))
        Next
        sListString = sbListString.ToString()
    End Sub

End Class
