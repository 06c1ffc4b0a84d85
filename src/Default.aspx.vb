Imports System.Xml
Imports System.Net
Public Class _Default
    Inherits System.Web.UI.Page
    Public Const svAlias = "AGENCY_ALIAS"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sURL, sResult As String
        Dim dtvAds As DataView
        sURL = "http://adv.softvoyage.com/vco/listadv.phtml?code_ag=AGENCY_CODE&alias=AGENCY_ALIAS"
        Try
            Dim wc As System.Net.WebClient = New System.Net.WebClient
            sResult = wc.DownloadString(sURL)
            If Left(sResult, Len("NO SPECIALS")) <> "NO SPECIALS" Then
                dtvAds = GetSpecials(sResult)
                myRepeaterUL.DataSource = dtvAds
                myRepeaterUL.DataBind()
            End If
        Catch ex As System.Net.HttpListenerException
            Console.WriteLine("Error accessing " & sURL & " - " & ex.Message)
        Catch ex2 As Exception
            Console.WriteLine("Error accessing " & sURL & " - " & ex2.Message)
        End Try

    End Sub

    Private Function GetSpecials(ByVal strAdlist As String)
        Dim arAd() As String = Nothing
        Dim iCounter As Integer
        Dim oDR As DataRow
        Dim oDT As DataTable
        Dim sURL As String
        Dim oWC As System.Net.WebClient
        Dim htAirports As Hashtable
        sURL = "http://adv.softvoyage.com/vco/getadv.phtml?code_ag=AGENCY_CODE&alias=AGENCY_ALIAS&id="
        oWC = New System.Net.WebClient
        oDT = New DataTable
        oDT.Columns.Add(New DataColumn("Desc", Type.GetType("System.String")))
        oDT.Columns.Add(New DataColumn("URL", Type.GetType("System.String")))
        oDT.Columns.Add(New DataColumn("Dates", Type.GetType("System.String")))
        oDT.Columns.Add(New DataColumn("BasePrice", Type.GetType("System.String")))
        oDT.Columns.Add(New DataColumn("Tax", Type.GetType("System.String")))
        oDT.Columns.Add(New DataColumn("Rating", Type.GetType("System.String")))
        Dim sPackageCode As String = ""

        '<TYPEFILE> (values are (EH: Exclusively Hotel; IH: Hotel + Trasfer; DA:Dynamic; AC: Class-Price))
        Dim sTypeFile As String = ""

        '<CURRENCY>
        Dim sCurrency As String = ""

        '<TOUR_OP_NAME>
        Dim sTourOpName As String = ""

        '<DTA> 
        Dim sDTA As String = ""

        '<PASSENGERS><ADULT><NB>
        Dim sADULT_NB As String = ""

        '<PASSENGERS><ADULT><PRICE>
        Dim sADULT_PRICE As String = ""

        '<PASSENGERS><ADULT><TAX>
        Dim sADULT_TAX As String = ""

        '<PASSENGERS><ADULT><TOTPAX>
        Dim sADULT_TOTPAX As String = ""

        '<PASSENGERS><ADULT><GRTOT>
        Dim sADULT_GRTOT As String = ""

        '<package tag>
        '<package><GATEWAY>
        Dim sGATEWAY As String = ""
        '<package><DESTINATION_VVP>
        Dim sDESTINATION_VVP As String = ""
        '<package><DESTINATION_NAME>
        Dim sDESTINATION_NAME As String = ""
        '<package><HOTEL_NAME>
        Dim sHOTEL_NAME As String = ""
        '<package><ROOM_DESCRIPTION>
        Dim sROOM_DESCRIPTION As String = ""
        '<package><OCCUPANCY_DESC>
        Dim sOCCUPANCY_DESC As String = ""
        '<package><MEAL_DESCRIPTION>
        Dim sMEAL_DESCRIPTION As String = ""
        '<package><DATE_DEP>
        Dim dtDeparture As DateTime
        '<ITINERARY><DATE_ARR>
        Dim dtArrival As DateTime
        '<package><DURATION>
        Dim sDURATION As String = ""
        '<package><STAR>
        Dim sSTAR As String = ""
        Dim sAirlineName As String
        Dim sFlightNo As String
        Dim sAirportDep As String
        Dim sDateDep As String
        Dim sTimeDep As String
        Dim sAirportArr As String
        Dim sDateArr As String
        Dim sTimeArr As String
        Dim bTakeFirst As Boolean
        Dim sStarDescription As String

        'load the XML file
        htAirports = LoadAirportsXML()
        'loop through each ads
        For Each strAdId As String In strAdlist.Split(",")
            'generate link for current ad and load into xml object
            Dim xmlDOM As New XmlDocument()
            xmlDOM.XmlResolver = Nothing
            xmlDOM.LoadXml(oWC.DownloadString(sURL & strAdId))
            Dim xmlDOMnodes As XmlNodeList = xmlDOM.DocumentElement.ChildNodes

            'set variable to parent node default value, in this case a string, for that level. e.g.:
            '    strAirline = "" & oxmlNode..InnerText(i.e.AirlineName)

            sPackageCode = ""

            '<TYPEFILE> (values are (EH: Exclusively Hotel; IH: Hotel + Trasfer; DA:Dynamic; AC: Class-Price))
            sTypeFile = ""

            '<CURRENCY>
            sCurrency = ""

            '<TOUR_OP_NAME>
            sTourOpName = ""

            '<DTA> 
            sDTA = ""

            '<PASSENGERS><ADULT><NB>
            sADULT_NB = ""

            '<PASSENGERS><ADULT><PRICE>
            sADULT_PRICE = ""

            '<PASSENGERS><ADULT><TAX>
            sADULT_TAX = ""

            '<PASSENGERS><ADULT><TOTPAX>
            sADULT_TOTPAX = ""

            '<PASSENGERS><ADULT><GRTOT>
            sADULT_GRTOT = ""

            '<package tag>
            '<package><GATEWAY>
            sGATEWAY = ""
            '<package><DESTINATION_VVP>
            sDESTINATION_VVP = ""
            '<package><DESTINATION_NAME>
            sDESTINATION_NAME = ""
            '<package><HOTEL_NAME>
            sHOTEL_NAME = ""
            '<package><ROOM_DESCRIPTION>
            sROOM_DESCRIPTION = ""
            '<package><OCCUPANCY_DESC>
            sOCCUPANCY_DESC = ""
            '<package><MEAL_DESCRIPTION>
            sMEAL_DESCRIPTION = ""
            '<package><DATE_DEP>
            dtDeparture = Nothing
            '<package><DURATION>
            sDURATION = ""
            '<package><STAR>
            sSTAR = ""

            'Airline name (check branch xml node value)
            sAirlineName = ""

            'Departure flight number (check branch xml node value)
            sFlightNo = ""

            'IATA airport code (check branch xml node value)
            '(IATA codes for airports, if we have it use the airport name.  if we don't, use the IATA code from the XML)
            sAirportDep = ""


            'Departure date (check branch xml node value)
            sDateDep = ""

            'Departure time (check branch xml node value)
            sTimeDep = ""

            'IATA airport code (check branch xml node value)
            '(IATA codes for airports, if we have it use the airport name.  if we don't, use the IATA code from the XML)
            sAirportArr = ""

            'Departure date - arrival  date (check branch xml node value) (may be different)
            sDateArr = ""

            'Departure time - arrival time (check branch xml node value) (may be different)
            sTimeArr = ""

            'load the identifier value (i.e. xmlFile.Name.ToString) and store in ad ID (to be used for link
            'to ads details page).  Note: this value is the same for the ad id as it is for the entire spec

            sPackageCode = strAdId

            For Each oxmlNode As XmlNode In xmlDOMnodes
                Select Case oxmlNode.Name
                    Case "CURRENCY" : sCurrency = oxmlNode.InnerText
                    Case "TOUR_OP_NAME" : sTourOpName = oxmlNode.InnerText
                    Case "TYPEFILE" : sTypeFile = oxmlNode.InnerText
                    Case "DTA" : sDTA = oxmlNode.InnerText

                    Case "PASSENGERS"
                        For Each oAdultNode As XmlNode In oxmlNode.ChildNodes
                            If oAdultNode.Name = "ADULT" Then
                                For Each oxmlSubNode As XmlNode In oAdultNode.ChildNodes
                                    Select Case oxmlSubNode.Name
                                        Case "NB" : sADULT_NB = oxmlSubNode.InnerText
                                        Case "PRICE" : sADULT_PRICE = oxmlSubNode.InnerText
                                        Case "TAX" : sADULT_TAX = oxmlSubNode.InnerText
                                        Case "TOTPAX" : sADULT_TOTPAX = oxmlSubNode.InnerText
                                        Case "GRTOT" : sADULT_GRTOT = oxmlSubNode.InnerText
                                    End Select
                                Next
                            End If
                        Next
                    Case "PACKAGE"
                        For Each oxmlSubNode As XmlNode In oxmlNode.ChildNodes
                            Select Case oxmlSubNode.Name
                                Case "GATEWAY" : If Trim(htAirports(UCase(oxmlSubNode.InnerText))) <> "" Then sGATEWAY = htAirports(UCase(oxmlSubNode.InnerText)) Else sGATEWAY = oxmlSubNode.InnerText
                                Case "DESTINATION_VVP" : sDESTINATION_VVP = oxmlSubNode.InnerText
                                Case "DESTINATION_NAME" : sDESTINATION_NAME = oxmlSubNode.InnerText
                                Case "HOTEL_NAME" : sHOTEL_NAME = oxmlSubNode.InnerText
                                Case "ROOM_DESCRIPTION" : sROOM_DESCRIPTION = oxmlSubNode.InnerText
                                Case "OCCUPANCY_DESC" : sOCCUPANCY_DESC = oxmlSubNode.InnerText
                                Case "MEAL_DESCRIPTION" : sMEAL_DESCRIPTION = oxmlSubNode.InnerText
                                Case "DATE_DEP" : dtDeparture = New DateTime(CInt(Left$(oxmlSubNode.InnerText, 4)), CInt(Mid$(oxmlSubNode.InnerText, 5, 2)), CInt(Right$(oxmlSubNode.InnerText, 2)), 0, 0, 0, 123)
                                Case "DURATION" : sDURATION = oxmlSubNode.InnerText
                                Case "STAR" : sSTAR = oxmlSubNode.InnerText
                            End Select
                        Next
                    Case "ITINERARIES"
                        bTakeFirst = True

                        For Each oxmlSubNode As XmlNode In oxmlNode.ChildNodes
                            If oxmlSubNode.Name = "ITINERARY" And bTakeFirst = True Then
                                bTakeFirst = False
                                For Each oxmlSubSubNode As XmlNode In oxmlSubNode.ChildNodes
                                    Select Case oxmlSubSubNode.Name
                                        Case "AIRLINE_NAME" : sAirlineName = oxmlSubSubNode.InnerText
                                        Case "FLIGHT_NO" : sFlightNo = oxmlSubSubNode.InnerText
                                        Case "AIRPORT_DEP" : If Trim(htAirports(UCase(oxmlSubSubNode.InnerText))) <> "" Then sAirportDep = htAirports(UCase(oxmlSubSubNode.InnerText)) Else sAirportDep = oxmlSubSubNode.InnerText
                                        Case "DATE_DEP" : dtDeparture = New DateTime(CInt(Left$(oxmlSubSubNode.InnerText, 4)), CInt(Mid$(oxmlSubSubNode.InnerText, 5, 2)), CInt(Right$(oxmlSubSubNode.InnerText, 2)), 0, 0, 0, 123)
                                        Case "TIME_DEP" : sTimeDep = oxmlSubSubNode.InnerText
                                        Case "AIRPORT_ARR" : If Trim(htAirports(UCase(oxmlSubSubNode.InnerText))) <> "" Then sAirportArr = htAirports(UCase(oxmlSubSubNode.InnerText)) Else sAirportArr = oxmlSubSubNode.InnerText
                                        Case "DATE_ARR" : dtArrival = New DateTime(CInt(Left$(oxmlSubSubNode.InnerText, 4)), CInt(Mid$(oxmlSubSubNode.InnerText, 5, 2)), CInt(Right$(oxmlSubSubNode.InnerText, 2)), 0, 0, 0, 123)
                                        Case "TIME_ARR" : sTimeArr = oxmlSubSubNode.InnerText
                                    End Select
                                Next
                            End If
                        Next
                End Select
            Next
            oDR = oDT.NewRow
            If Trim(sSTAR) = "" Then
                oDR(0) = sAirportDep & " to " & sAirportArr
            Else
                oDR(0) = sGATEWAY & " to " & sDESTINATION_NAME
            End If
            oDR(1) = "http://vco.sax.softvoyage.com/cgi-bin/resultsadv.cgi?code_ag=AGENCY_CODE&amp;alias=" & svAlias & "&amp;id=" & sPackageCode
            If dtDeparture = Nothing Then oDR(2) = "" Else oDR(2) = dtDeparture.ToString("MMM d")
            oDR(3) = sADULT_PRICE
            oDR(4) = sADULT_TAX

            If Trim(sSTAR) = "" Then
                oDR(5) = sHOTEL_NAME
            Else
                Dim sStars As String = ""
                For i As Integer = 1 To CInt(sSTAR)
                    sStars &= "<img src=bright_yellow_star.png width=15 border=0 />"
                Next
                oDR(5) = sHOTEL_NAME & " " & sStars
            End If
            oDT.Rows.Add(oDR)
        Next
        Return New DataView(oDT)

    End Function

    Public Function LoadAirportsXML() As Hashtable
        Dim xmlAirports As New XmlDocument()
        Dim xmlCurAirport As New XmlDocument()

        Dim sCode As String = ""
        Dim sValue As String = ""
        Dim ht As New Hashtable

        xmlAirports.XmlResolver = Nothing
        xmlAirports.Load(Web.HttpContext.Current.Server.MapPath("~/App_Data/airports.xml"))

        Dim rootNodes As XmlNodeList = xmlAirports.GetElementsByTagName("airports")
        For Each rootNode As XmlNode In rootNodes
            For Each subNode As XmlNode In rootNode.ChildNodes
                For Each subsubNode As XmlNode In subNode.ChildNodes
                    Select Case subsubNode.Name
                        Case "code" : sCode = subsubNode.InnerText
                        Case "desc" : sValue = subsubNode.InnerText
                    End Select
                Next

                If Not ht.ContainsKey(sCode) Then ht.Add(sCode, sValue)
            Next
        Next

        Return ht
    End Function

End Class
