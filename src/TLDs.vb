''' <summary>
''' Turns two-letter domain codes into readable country names, and guesses such a code from
''' fragments of a URL's text. s_NameTLD is a plain lookup from a lower-cased code to a display
''' name, and it hands back unknown codes unchanged. The three estimating functions each return
''' either a code or an empty string. The generic one walks a long ordered list of substring tests
''' and stops at the first hit, so list position decides which code wins when a URL holds more than
''' one fragment. Every code the estimators can return has a case in s_NameTLD, and the module keeps
''' no state between calls.
''' </summary>
Module TLDs
    ' given a sTLD code, turn into a nationality
    Public Function s_NameTLD(ByRef sTLD As String) As String
        ' The code is lower-cased before matching, so "DE" and "de" both give "Germany". A Nothing
        ' argument throws a NullReferenceException here because ToLower is called on it. There is
        ' no Case Else, so any code not listed drops through to the final Return.
        Select Case sTLD.ToLower
            Case "uk"
                Return "UK"
            Case "es"
                Return "Spain"
            Case "it"
                Return "Italy" ' edit manually based on the text or domain
            Case "fr"
                Return "France" 'edit manually
            Case "de"
                Return "Germany"
            Case "dk"
                Return "Denmark"
            Case "se"
                Return "Sweden"
            Case "fi"
                Return "Finland"
            Case "pt"
                Return "Portugal"
            Case "gr"
                Return "Greece"
            Case "at"
                Return "Austria"
            Case "au"
                ' Unlike the other branches this one does not return. It overwrites the ByRef
                ' argument, so the final Return yields "Australia", and the caller's own variable
                ' now holds "Australia" too. A second call with that same variable lower-cases it
                ' to "australia", matches nothing and returns "Australia" again.
                sTLD = "Australia"
            Case "nz"
                Return "New Zealand"
            Case "cn"
                Return "China"
            Case "hk"
                Return "Hong Kong" 'also =china
            Case "jp"
                Return "Japan"
            Case "ca"
                Return "Canada"
            Case "us"
                Return "USA" 'edit manually if needed
            ' Not every result is a country: this branch, "eu" and "tv" give labels such as "USA
            ' (edu)" and "European Union". They stand as values of their own beside "USA" and the
            ' country names in anything built from these results.
            Case "edu" '2
                Return "USA (edu)"

            Case "mx" '2
                Return "Mexico"
            Case "il" '2
                Return "Israel"
            Case "tk"
                Return "Tokelau" 'freenom.com - .ml,.ga,.cf,.tk are being used for bots that post periodically with hashtags, each bot appears only once
            Case "ir"
                Return "Iran"
            Case "ar"
                Return "Argentina"
            Case "in"
                Return "India"
            Case "ru"
                Return "Russia"
            Case "cz"
                Return "Czech Republic"
            Case "pl"
                Return "Poland"
            Case "ie"
                Return "Ireland"
            Case "is"
                Return "Iceland"
            Case "tw"
                Return "Taiwan"
            Case "no"
                Return "Norway"
            Case "si"
                Return "Slovenia"
            Case "lv"
                Return "Latvia"
            Case "hu"
                Return "Hungary"
            Case "ph"
                Return "Philippines"
            Case "ba"
                Return "Bosnia & Herzegovina" ' audience
            Case "my"
                Return "Malaysia"
            Case "za"
                Return "South Africa" ' local groups - 8 groups
            Case "be"
                Return "Belgium"
            Case "br"
                Return "Brazil" ' audience country Brasilia
            Case "nl"
                Return "Netherlands"
            Case "lu"
                Return "Luxemburg"
            Case "lt"
                Return "Lithuania"
            Case "mk"
                Return "Macedonia"
            Case "li"
                Return "Liechtenstein"
            Case "ch"
                Return "Switzerland"
            Case "hr"
                Return "Croatia"
            Case "ps"
                Return "Palestine"
            Case "eg"
                Return "Egypt"
            Case "ec"
                Return "Ecuador"
            Case "pk"
                Return "Pakistan"
            Case "do"
                Return "Dominican Republic"
            Case "lb"
                Return "Lebanon"
            Case "ro"
                Return "Romania"
            Case "bg"
                Return "Bulgaria"
            Case "uy"
                Return "Uruguay"
            Case "tr"
                Return "Turkey"
            Case "eu"
                Return "European Union"
            Case "cl"
                Return "Chile"
            Case "mo"
                Return "Macau"
            Case "sk"
                Return "Slovakia"
            Case "sn"
                Return "Senegal"
            Case "pr"
                Return "Puerto Rico"
            Case "co"
                Return "Colombia"
            Case "id"
                Return "Indonesia"
            Case "py"
                Return "Paraguay"
            Case "ma"
                Return "Morocco"
            Case "th"
                Return "Thailand"
            Case "tt"
                Return "Trinidad & Tobago"
            Case "jm"
                Return "Jamaica"
            Case "to"
                Return "Tonga"
            Case "tv"
                Return "Tuvalu (used for TV)"
        End Select

        ' Reached for unknown codes and for "au". Unknown input comes back exactly as passed,
        ' keeping its original casing, so "XX" returns "XX". An empty string matches no case and
        ' is returned as it came.
        Return sTLD
    End Function

    ''' <summary>
    ''' Returns "jp" when the URL text contains that one host name anywhere, and an empty string
    ''' otherwise. The test is case-sensitive, and the ByRef argument is never written.
    ''' </summary>
    Public Function s_EstimateTLDFromToURL(ByRef sURL As String) As String
        If sURL.IndexOf("slowfood.to") >= 0 Then Return "jp"
        Return ""
    End Function
    ''' <summary>
    ''' Same shape as the function above with a different host fragment: "jp" on a case-sensitive
    ''' substring hit, and an empty string on anything else.
    ''' </summary>
    Public Function s_EstimateTLDFromTvURL(ByRef sURL As String) As String
        If sURL.IndexOf("slowfood-naniwa.or.tv") >= 0 Then Return "jp"
        Return ""
    End Function

    'https://en.wikipedia.org/wiki/Country_code_top-level_domain#Table_of_Alpha-2_ccTLDs
    Public Function s_EstimateTLDFromGenericURL(ByRef sURL As String) As String
        ' Calling ToLower here makes a Nothing URL throw a NullReferenceException before any test
        ' runs.
        Dim sLocase As String = sURL.ToLower
        ' first try the path/host
        If sURL.IndexOf("japan") >= 0 Then Return "jp"
        If sURL.IndexOf("shinshu") >= 0 Then Return "jp"
        If sURL.IndexOf("kobe") >= 0 Then Return "jp"
        If sURL.IndexOf("kyoto") >= 0 Then Return "jp"
        If sURL.IndexOf("yamagata") >= 0 Then Return "jp"
        If sURL.IndexOf("harima") >= 0 Then Return "jp"
        If sURL.IndexOf("yokocho") >= 0 Then Return "jp"
        If sURL.IndexOf("tokyobay") >= 0 Then Return "jp"
        ' The trailing dot ties the fragment to the end of a host label, so a label "aomori"
        ' followed by a dot matches, while the same letters running on into a longer word do not.
        If sURL.IndexOf("aomori.") >= 0 Then Return "jp"
        If sURL.IndexOf("slowfoodnara") >= 0 Then Return "jp"
        If sURL.IndexOf("tsukiji") >= 0 Then Return "jp"
        If sURL.IndexOf("niigata") >= 0 Then Return "jp"
        If sURL.IndexOf("slowaichi") >= 0 Then Return "jp"
        If sURL.IndexOf("awajishima") >= 0 Then Return "jp"
        If sURL.IndexOf("nagasaki") >= 0 Then Return "jp"
        If sURL.IndexOf("slowfoodhadano") >= 0 Then Return "jp"
        If sURL.IndexOf("chikugo") >= 0 Then Return "jp"
        If sURL.IndexOf("suginami") >= 0 Then Return "jp"
        If sURL.IndexOf("slowfood-k.com") >= 0 Then Return "jp"
        If sURL.IndexOf("edotokyo") >= 0 Then Return "jp"

        ' A URL holding both "italy" and "terramadre.info" returns here. Either test gives "it",
        ' so swapping these two lines would not change any result.
        If sURL.IndexOf("italy") >= 0 Then Return "it" ' cover also twitter.terramadre.info/italy 
        If sURL.IndexOf("terramadre.info") >= 0 Then Return "it" ' cover also twitter.terramadre.info/italy 
        If sURL.IndexOf("torino") >= 0 Then Return "it"
        If sURL.IndexOf("tortonese") >= 0 Then Return "it"
        If sURL.IndexOf("umbertide") >= 0 Then Return "it"
        If sURL.IndexOf("milan") >= 0 Then Return "it"
        ' As with "aomori.", the dot keeps this short fragment to a label ending in "alba", so a
        ' host such as one containing "albany" does not reach "it" through this line.
        If sURL.IndexOf("alba.") >= 0 Then Return "it"

        If sURL.IndexOf("colorno") >= 0 Then Return "it"
        If sURL.IndexOf("ciampino") >= 0 Then Return "it"
        If sURL.IndexOf("cairo-montenotte") >= 0 Then Return "it"
        If sURL.IndexOf("montevarchi") >= 0 Then Return "it"
        If sURL.IndexOf("san-miniato") >= 0 Then Return "it"
        If sURL.IndexOf("sarzana") >= 0 Then Return "it"
        If sURL.IndexOf("calamandrana") >= 0 Then Return "it"
        If sURL.IndexOf("bologna") >= 0 Then Return "it"
        If sURL.IndexOf("turin") >= 0 Then Return "it"
        If sURL.IndexOf("samoggiaelavino") >= 0 Then Return "it"
        If sURL.IndexOf("perugia") >= 0 Then Return "it"
        If sURL.IndexOf("monferrato") >= 0 Then Return "it"
        If sURL.IndexOf("lomellina") >= 0 Then Return "it"
        If sURL.IndexOf("ottoluoghi") >= 0 Then Return "it"
        ' Sits among the Italian tests but returns "es". Placement inside a country block means
        ' nothing by itself; only its order against fragments that could appear in the same URL
        ' affects results.
        If sURL.IndexOf("gipuzkoa.") >= 0 Then Return "es"
        If sURL.IndexOf("pescara") >= 0 Then Return "it"
        If sURL.IndexOf("torinese") >= 0 Then Return "it"
        If sURL.IndexOf("it-it") = 0 Then Return "it"
        If sURL.IndexOf("slowfoodcondesaroma.") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodnuoro") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodcampania.") >= 0 Then Return "it"
        If sURL.IndexOf("campiflegrei") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodvaldossola") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodlagomaggiore") >= 0 Then Return "it"
        If sURL.IndexOf("slowfood.volturno") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodverona") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodischiaeprocida.") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodorvieto.") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodparma.") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodpc.") >= 0 Then Return "it"
        If sURL.IndexOf("tivoli") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodtreviglio") >= 0 Then Return "it"
        If sURL.IndexOf("vallagarina") >= 0 Then Return "it"
        If sURL.IndexOf("trentoslowfood.webnet32.com") >= 0 Then Return "it"
        If sURL.IndexOf("sanbenedettovaldaso") >= 0 Then Return "it"
        If sURL.IndexOf("slowfoodsabina.") >= 0 Then Return "it"

        If sURL.IndexOf("espanol") >= 0 Then Return "es"
        If sURL.IndexOf("es-es.") = 0 Then Return "es"
        ' Unlike the start-anchored test above it, "-es." counts anywhere in the string. Any host
        ' label ending in "-es" and followed by a dot yields "es", unless an earlier fragment
        ' already matched.
        If sURL.IndexOf("-es.") >= 0 Then Return "es"
        If sURL.IndexOf("hbl.typepad.com") >= 0 Then Return "es"
        If sURL.IndexOf("huesca") >= 0 Then Return "es"
        If sURL.IndexOf("slowfoodbcn.") >= 0 Then Return "es"
        If sURL.IndexOf("terresdelleida") >= 0 Then Return "es"
        If sURL.IndexOf("vallesoriental") >= 0 Then Return "es"
        If sURL.IndexOf("slowfoodib.") >= 0 Then Return "es"
        If sURL.IndexOf("madrid") >= 0 Then Return "es"

        If sURL.IndexOf("cagouilleure") >= 0 Then Return "fr"
        If sURL.IndexOf("lescanutsecerveles") >= 0 Then Return "fr"
        If sURL.IndexOf("lesgourmetsexplorateurs.com") >= 0 Then Return "fr"
        ' Another Spanish fragment placed among the French ones; it returns "es" as soon as it is
        ' seen.
        If sURL.IndexOf("slowfoodzgz.") >= 0 Then Return "es"
        If sURL.IndexOf("schnaeckele") >= 0 Then Return "fr"
        If sURL.IndexOf("toulousain") >= 0 Then Return "fr"
        If sURL.IndexOf("solognesancerre") >= 0 Then Return "fr"
        ' Dots on both sides mean "paris" must be a whole label between two dots, such as a
        ' subdomain; the letters inside a longer word do not match.
        If sURL.IndexOf(".paris.") >= 0 Then Return "fr"
        If sURL.IndexOf("bastille") >= 0 Then Return "fr"
        If sURL.IndexOf("segonzac") >= 0 Then Return "fr"
        If sURL.IndexOf("-surlepont.") >= 0 Then Return "fr"

        If sURL.IndexOf("ireland") >= 0 Then Return "ie"
        If sURL.IndexOf("corkcity") >= 0 Then Return "ie"
        If sURL.IndexOf("slowfoodclare.com") >= 0 Then Return "ie"
        If sURL.IndexOf("dublin") >= 0 Then Return "ie"
        If sURL.IndexOf("galway") >= 0 Then Return "ie"
        If sURL.IndexOf("slowfoodsugarloafclub.") >= 0 Then Return "ie"


        ' Canada is checked well before the later US block. A URL containing both "vancouver" and
        ' "columbia" returns "ca" here and never reaches the "columbia" test.
        If sURL.IndexOf("vancouver") >= 0 Then Return "ca"
        If sURL.IndexOf("yukon") >= 0 Then Return "ca"
        If sURL.IndexOf("montreal") >= 0 Then Return "ca"
        If sURL.IndexOf("ottawa") >= 0 Then Return "ca"
        If sURL.IndexOf("slowfoodcyclesunday.") >= 0 Then Return "ca"
        If sURL.IndexOf("slowfoodelora.") >= 0 Then Return "ca"
        If sURL.IndexOf("slowfoodns.") >= 0 Then Return "ca"
        If sURL.IndexOf("slowfoodperthcounty.") >= 0 Then Return "ca"
        If sURL.IndexOf("winnipeg") >= 0 Then Return "ca"

        ' The first US block comes after the Japanese, Italian, Spanish, French, Irish and
        ' Canadian fragments. A URL holding both "madrid" and "chicago" therefore returns "es".
        If sURL.IndexOf("usa.org") >= 0 Then Return "us"
        If sURL.IndexOf("sonomavalley") >= 0 Then Return "us"
        ' Start-anchored like the locale tests, so only a string that begins with "ctslowfood"
        ' matches here.
        If sURL.IndexOf("ctslowfood") = 0 Then Return "us" ' ctslowfood.org and ct.slowfood.org/usa
        If sURL.IndexOf("greenville") >= 0 Then Return "us"
        If sURL.IndexOf("dallas") >= 0 Then Return "us"
        If sURL.IndexOf("pennstate") >= 0 Then Return "us"
        If sURL.IndexOf("hampshiresf") >= 0 Then Return "us"
        If sURL.IndexOf("neworleans") >= 0 Then Return "us"
        If sURL.IndexOf("cachevalley") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodpgh.com") >= 0 Then Return "us"
        If sURL.IndexOf("slowfood-marin.com") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodeugene.org") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodfirstcoast.com") >= 0 Then Return "us"
        If sURL.IndexOf("necislowfood") >= 0 Then Return "us"
        If sURL.IndexOf("sfcarleton") >= 0 Then Return "us"
        If sURL.IndexOf("sfocuofd.") >= 0 Then Return "us"
        If sURL.IndexOf("marksville") >= 0 Then Return "us"
        If sURL.IndexOf("sarasota") >= 0 Then Return "us"
        If sURL.IndexOf("berkeley") >= 0 Then Return "us"
        If sURL.IndexOf("sanfrancisco") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodrr.org") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodwise.org") >= 0 Then Return "us"
        If sURL.IndexOf("sandiego") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodlandandsea") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcentralpa") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodaustin") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodriogrande.org") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodla.com") >= 0 Then Return "us"
        If sURL.IndexOf("michiana") >= 0 Then Return "us"
        If sURL.IndexOf("ozarkslowfood") >= 0 Then Return "us"
        ' Broader than "sonomavalley" tested above. Both give "us", so a URL with either fragment
        ' ends with the same code.
        If sURL.IndexOf("sonoma") >= 0 Then Return "us"
        If sURL.IndexOf("aicasd") >= 0 Then Return "us"
        If sURL.IndexOf("alameda") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodap.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodnyc.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodportland.com") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodpiedmont.org") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodboone") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodatlanta.org") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcharlotte.org") >= 0 Then Return "us"
        If sURL.IndexOf("batonrouge") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodbirmingham.com") >= 0 Then Return "us"
        If sURL.IndexOf("bloomington") >= 0 Then Return "us"
        If sURL.IndexOf("bluegrass") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodboston") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodbu.") >= 0 Then Return "us"
        If sURL.IndexOf("tufts") >= 0 Then Return "us"
        If sURL.IndexOf("boulder") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcu.") >= 0 Then Return "us"
        If sURL.IndexOf("brandywinevalley") >= 0 Then Return "us"
        If sURL.IndexOf("buffalo") >= 0 Then Return "us"
        If sURL.IndexOf("denver") >= 0 Then Return "us"
        If sURL.IndexOf("cachelapoudre") >= 0 Then Return "us"
        If sURL.IndexOf("capecod") >= 0 Then Return "us"
        If sURL.IndexOf("marthasvineyard") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcats.") >= 0 Then Return "us"
        If sURL.IndexOf("centralnj") >= 0 Then Return "us"
        If sURL.IndexOf("charleston") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodtriangle.") >= 0 Then Return "us"
        If sURL.IndexOf("chicago") >= 0 Then Return "us"
        If sURL.IndexOf("cincinnati") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcolumbus.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcitysedge.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcny.") >= 0 Then Return "us"

        If sURL.IndexOf("slowfooduk.") >= 0 Then Return "uk"
        If sURL.IndexOf("drosyfenai") >= 0 Then Return "uk"
        ' Start-anchored, so only strings beginning with "en-gb." match. The code returned is
        ' "uk", which s_NameTLD maps to "UK".
        If sURL.IndexOf("en-gb.") = 0 Then Return "uk"
        If sURL.IndexOf("linlithgow") >= 0 Then Return "uk"
        If sURL.IndexOf("-oxon") >= 0 Then Return "uk"
        If sURL.IndexOf("slowfoodlondon") >= 0 Then Return "uk"
        If sURL.IndexOf("bristol") >= 0 Then Return "uk"
        If sURL.IndexOf("slowfoodbw.") >= 0 Then Return "uk"
        If sURL.IndexOf("youthfoodmovementuk.") >= 0 Then Return "uk"
        If sURL.IndexOf("northumberland") >= 0 Then Return "uk"
        If sURL.IndexOf("yorkshire") >= 0 Then Return "uk"
        If sURL.IndexOf("nottingham") >= 0 Then Return "uk"
        If sURL.IndexOf("slowfoodpeakandstaffs") >= 0 Then Return "uk"
        If sURL.IndexOf("slowfoodwarks.") >= 0 Then Return "uk"


        If sURL.IndexOf("argentina") >= 0 Then Return "ar"
        If sURL.IndexOf("slowfoodrosario.") >= 0 Then Return "ar"

        If sURL.IndexOf("austria") >= 0 Then Return "at"
        If sURL.IndexOf("parndorf") >= 0 Then Return "at"
        If sURL.IndexOf("styria") >= 0 Then Return "at"

        ' s_NameTLD has no Return of its own for "au". Passing this result there still produces
        ' "Australia", through the overwritten argument.
        If sURL.IndexOf("hobart") >= 0 Then Return "au"
        If sURL.IndexOf("-nsw.") >= 0 Then Return "au"
        If sURL.IndexOf("canberra") >= 0 Then Return "au"
        If sURL.IndexOf("slowfoodgtc.com") >= 0 Then Return "au"
        If sURL.IndexOf("slowfoodsouthernhighlands.com") >= 0 Then Return "au"
        If sURL.IndexOf("slowfoodnoosa.com") >= 0 Then Return "au"
        If sURL.IndexOf("brisbane") >= 0 Then Return "au"

        If sURL.IndexOf("arraialdajuda") >= 0 Then Return "br"
        If sURL.IndexOf("brasil") >= 0 Then Return "br"
        If sURL.IndexOf("slowfoodcerrado.org") >= 0 Then Return "br"
        If sURL.IndexOf("slowfoodsp.blogspot") >= 0 Then Return "br"
        If sURL.IndexOf("campolindo") >= 0 Then Return "br"
        If sURL.IndexOf("slowfoodpiquenique") >= 0 Then Return "br"
        If sURL.IndexOf("pt-br") = 0 Then Return "br"
        If sURL.IndexOf("slowfoodpira.") >= 0 Then Return "br"

        If sURL.IndexOf("chile") >= 0 Then Return "cl"
        If sURL.IndexOf("slowconviviadelsur") >= 0 Then Return "cl"

        If sURL.IndexOf("colombia") >= 0 Then Return "co"

        If sURL.IndexOf("slowfoodsaturday.org") >= 0 Then Return "cn"
        If sURL.IndexOf("conviviumslowfoodparaiso.jimdo.com") >= 0 Then Return "do"
        ' This specific host must stay above the bare "athens" test. For
        ' "slowfoodathens.weebly.com" the next line would also match, so moving this line below it
        ' would change the answer from "us" to "gr".
        If sURL.IndexOf("slowfoodathens.weebly.com") >= 0 Then Return "us"
        If sURL.IndexOf("athens") >= 0 Then Return "gr"

        If sURL.IndexOf("ecuador") >= 0 Then Return "ec"
        If sURL.IndexOf("conviviumsfca") >= 0 Then Return "ec"

        ' Gives "eu", which s_NameTLD turns into "European Union" rather than a country name.
        If sURL.IndexOf("dreamcanteen.ning.com") >= 0 Then Return "eu"

        If sURL.IndexOf("fi-fi.") = 0 Then Return "fi" 'fi-fi.restaurantiofmia.net
        If sURL.IndexOf("vastnyland") >= 0 Then Return "fi"
        ' Short fragments such as "riga", "oslo", "cluj", "ohio" or "utah" hit wherever those
        ' letters appear in the URL. When more than one fragment is present, their position
        ' relative to other tests decides the result.
        If sURL.IndexOf("riga") >= 0 Then Return "lv"
        If sURL.IndexOf("slowfoodubud.com") >= 0 Then Return "id"

        If sURL.IndexOf("israel") >= 0 Then Return "il"
        If sURL.IndexOf("tel-aviv") >= 0 Then Return "il"

        If sURL.IndexOf("lebanon") >= 0 Then Return "lb"
        If sURL.IndexOf("beirut") >= 0 Then Return "lb"
        ' This fragment includes a path segment, so it matches only when the full URL with its
        ' path is passed in, not just the host.
        If sURL.IndexOf("earthmarkets.net/network/tripoli") >= 0 Then Return "lb"

        If sURL.IndexOf("vilnius") >= 0 Then Return "lt"

        If sURL.IndexOf("slowfoodhk.") >= 0 Then Return "hk"
        If sURL.IndexOf("slowfood.jamaica") >= 0 Then Return "jm"

        If sURL.IndexOf("maroc") >= 0 Then Return "ma"

        ' Start-anchored like the other locale-prefix tests; a string that merely contains "mk-mk"
        ' later on does not match.
        If sURL.IndexOf("mk-mk") = 0 Then Return "mk"
        If sURL.IndexOf("slowfoodvodno") >= 0 Then Return "mk"

        If sURL.IndexOf("macau") >= 0 Then Return "mo"

        If sURL.IndexOf("chefsdequeretaro-artg.org") >= 0 Then Return "mx"
        If sURL.IndexOf("michoacan") >= 0 Then Return "mx"
        If sURL.IndexOf("yucatan") >= 0 Then Return "mx"

        If sURL.IndexOf("slowfoodhardanger.") >= 0 Then Return "no"
        If sURL.IndexOf("slowfoodroros.") >= 0 Then Return "no"
        If sURL.IndexOf("oslo") >= 0 Then Return "no"
        If sURL.IndexOf("slowfoodabc.org") >= 0 Then Return "no"
        If sURL.IndexOf("slowfoodsenja.") >= 0 Then Return "no"

        ' Written without a space or hyphen, so it matches only host or path text where the two
        ' words run together.
        If sURL.IndexOf("newzealand") >= 0 Then Return "nz"
        If sURL.IndexOf("waitakere") >= 0 Then Return "nz"
        If sURL.IndexOf("slowfoodmarlborough.") >= 0 Then Return "nz"
        If sURL.IndexOf("wellington") >= 0 Then Return "nz"

        If sURL.IndexOf("warszawa.") >= 0 Then Return "pl"

        If sURL.IndexOf("boricua") >= 0 Then Return "pr"
        If sURL.IndexOf("puertorico") >= 0 Then Return "pr"

        If sURL.IndexOf("palestine") >= 0 Then Return "ps"
        If sURL.IndexOf("baitalkarama") >= 0 Then Return "ps"
        If sURL.IndexOf("palestine") >= 0 Then Return "ps"

        If sURL.IndexOf("pt-pt") = 0 Then Return "pt" 'does not work 
        If sURL.IndexOf("slowfoodminho.") >= 0 Then Return "pt"
        If sURL.IndexOf("portugal") >= 0 Then Return "pt"

        If sURL.IndexOf("slowpy.wordpress.com") >= 0 Then Return "py"

        If sURL.IndexOf("bucharest") >= 0 Then Return "ro"
        If sURL.IndexOf("cluj") >= 0 Then Return "ro"
        If sURL.IndexOf("romania") >= 0 Then Return "ro"

        If sURL.IndexOf("scania") >= 0 Then Return "se"
        If sURL.IndexOf("sapmi") >= 0 Then Return "se"
        If sURL.IndexOf("slowfoodhalland.") >= 0 Then Return "se"

        If sURL.IndexOf("slowfoodbennojapalante") >= 0 Then Return "sn"

        If sURL.IndexOf("turkey") >= 0 Then Return "tr"
        If sURL.IndexOf("seferihisar") >= 0 Then Return "tr"
        If sURL.IndexOf("fikirsahibidamaklar") >= 0 Then Return "tr"
        If sURL.IndexOf("anadolu.com") >= 0 Then Return "tr"
        If sURL.IndexOf("yagmurboreg") >= 0 Then Return "tr"
        If sURL.IndexOf("samsun") >= 0 Then Return "tr"

        If sURL.IndexOf("trinbago") >= 0 Then Return "tt"

        If sURL.IndexOf("taiwan") >= 0 Then Return "tw"

        If sURL.IndexOf("uruguay") >= 0 Then Return "uy"
        If sURL.IndexOf("slowfoodcanelones.") >= 0 Then Return "uy"

        ' The second US block comes after every other country. Any non-US fragment in the same URL
        ' wins over these: a URL containing both "oslo" and "seattle" returns "no".
        If sURL.IndexOf("coloradosprings") >= 0 Then Return "us"
        ' Differs by one letter from "colombia", which is tested earlier and returns "co"; this
        ' spelling returns "us".
        If sURL.IndexOf("columbia") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcorvallis.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooddc.org") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooddelmarva.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooddeltadiablo.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooddesertcities.org") >= 0 Then Return "us"
        If sURL.IndexOf("detroit") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooddowneast.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodeastend.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodsewashington") >= 0 Then Return "us"
        If sURL.IndexOf("yamhillcounty") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodswwa.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodolympia.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodsnovalley.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodfingerlakes.") >= 0 Then Return "us"
        If sURL.IndexOf("gainesville") >= 0 Then Return "us"
        If sURL.IndexOf("orlando") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodgladestocoast.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodgreatvalley.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodgrinnell.") >= 0 Then Return "us"
        If sURL.IndexOf("harrisburg") >= 0 Then Return "us"
        If sURL.IndexOf("hawaii") >= 0 Then Return "us"
        ' "slowfoodkcc." and the later "slowfoodkc." cannot both match one host. In "slowfoodkcc."
        ' the letters "slowfoodkc" are followed by "c", not by a dot, so the trailing dot keeps
        ' the two tests apart whatever their order.
        If sURL.IndexOf("slowfoodkcc.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodkauai.") >= 0 Then Return "us"
        If sURL.IndexOf("oahu") >= 0 Then Return "us"
        If sURL.IndexOf("highdesert") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodhuntington.") >= 0 Then Return "us"
        If sURL.IndexOf("huronvalley.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodhv.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodindy.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodkatytrail.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodkc.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodstl.") >= 0 Then Return "us"
        If sURL.IndexOf("knoxville") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodoc.") >= 0 Then Return "us"
        If sURL.IndexOf("temeculavalley") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodmadera.") >= 0 Then Return "us"
        If sURL.IndexOf("lasvegas") >= 0 Then Return "us"
        If sURL.IndexOf("santabarbara") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodlakesuperior") >= 0 Then Return "us"
        If sURL.IndexOf("laketahoe") >= 0 Then Return "us"
        If sURL.IndexOf("seattle") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodlcb.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooduw.") >= 0 Then Return "us"
        If sURL.IndexOf("madison") >= 0 Then Return "us"
        If sURL.IndexOf("maui.org") >= 0 Then Return "us"
        If sURL.IndexOf("maumeevalley") >= 0 Then Return "us"
        If sURL.IndexOf("memphis") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodmetronorth.") >= 0 Then Return "us"
        If sURL.IndexOf("miami") >= 0 Then Return "us"
        If sURL.IndexOf("maine") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodmn.") >= 0 Then Return "us"
        If sURL.IndexOf("mohawkvalley") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodmsu.") >= 0 Then Return "us"
        If sURL.IndexOf("napavalley") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodnaz.") >= 0 Then Return "us"
        If sURL.IndexOf("nebraska") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodnla.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodnnj.") >= 0 Then Return "us"
        If sURL.IndexOf("ohio") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodoberlin.") >= 0 Then Return "us"
        If sURL.IndexOf("sandiego") >= 0 Then Return "us"
        If sURL.IndexOf("okanogan") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodokc.") >= 0 Then Return "us"
        If sURL.IndexOf("omaha") >= 0 Then Return "us"
        If sURL.IndexOf("philly") >= 0 Then Return "us"
        If sURL.IndexOf("phoenix") >= 0 Then Return "us"
        ' Broader than the "slowfoodportland.com" test in the first US block. Both give "us", so a
        ' hit on either ends with the same code.
        If sURL.IndexOf("portland") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodpotawatomi.") >= 0 Then Return "us"
        If sURL.IndexOf("princeton") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodreno") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodri.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodroaringfork") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodrva.org") >= 0 Then Return "us"
        If sURL.IndexOf("sacramento") >= 0 Then Return "us"
        If sURL.IndexOf("santacruz") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodyolo.") >= 0 Then Return "us"
        If sURL.IndexOf("southbay") >= 0 Then Return "us"
        If sURL.IndexOf("santafe") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodsaratoga") >= 0 Then Return "us"
        If sURL.IndexOf("unhslowfood.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodseacoast") >= 0 Then Return "us"
        If sURL.IndexOf("tucson") >= 0 Then Return "us"
        If sURL.IndexOf("shastacascade.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodskagit.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodsolano.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodssu.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodsoutherntier.") >= 0 Then Return "us"
        ' A whole state name, so any URL with these letters in host or path returns "us" if no
        ' earlier fragment matched.
        If sURL.IndexOf("florida") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodswmo.") >= 0 Then Return "us"
        If sURL.IndexOf("tampabay") >= 0 Then Return "us"
        If sURL.IndexOf("tulsa") >= 0 Then Return "us"
        If sURL.IndexOf("ucsd") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodunt.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodupderiva.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooduri.") >= 0 Then Return "us"
        If sURL.IndexOf("utah") >= 0 Then Return "us"
        If sURL.IndexOf("slowfooduv.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodwesternslope.") >= 0 Then Return "us"
        If sURL.IndexOf("tetonslowfood.") >= 0 Then Return "us"
        If sURL.IndexOf("texas") >= 0 Then Return "us"
        If sURL.IndexOf("vermont") >= 0 Then Return "us"
        If sURL.IndexOf("westernmass.") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodredlands") >= 0 Then Return "us"
        If sURL.IndexOf("slowfoodcalaveras") >= 0 Then Return "us"
        If sURL.IndexOf("spokane") >= 0 Then Return "us"
        ' Last fragment in the list; a URL matching none of the tests falls through to the
        ' empty-string return below.
        If sURL.IndexOf("springfield") >= 0 Then Return "us"


        ' No test matched. An empty URL also ends here, since IndexOf of a non-empty fragment in
        ' an empty string returns -1 for every test above.
        Return ""
    End Function

End Module
