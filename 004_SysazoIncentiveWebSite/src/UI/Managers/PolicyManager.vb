Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Caching
Imports System.Xml
Imports System.Threading
Imports System.IO
Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports File = System.IO.File
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Managers
    ''' <summary>
    ''' Manager to handle user group policies
    ''' </summary>
    ''' <remarks></remarks>
	Public Class PolicyManager

		''' <summary>
		''' The same dictionary object comes from the application cache for every instance and every
		''' request, so treat it as read-only.
		''' </summary>
		Private m_objPolicies As Dictionary(Of String, PolicyItem)

        ''' <summary>
        ''' Name and Description are filled together in PopulateList, so they always have the same
        ''' "lang" keys.
        ''' </summary>
        Public Structure PolicyItem
            Public ID As String
            Public Name As Dictionary(Of String, String)
            Public Description As Dictionary(Of String, String)
            Public IsDefault As Boolean
        End Structure

		''' <summary>
		''' Loads policies list
		''' </summary>
		''' <remarks></remarks>
		Public Sub New()
			' Check if cached list exists
			If HttpContext.Current.Cache("incentivepolicies") Is Nothing Then
				' If policies.xml is missing or fails to load, nothing is cached, so every new
				' instance tries to load it again.
				PopulateList()
			End If
			' Load policies from cached object
			m_objPolicies = CType(HttpContext.Current.Cache("incentivepolicies"), Dictionary(Of String, PolicyItem))
		End Sub

		''' <summary>
		''' Has Policy
		''' Checks if a user has a policy or been given it
		''' </summary>
		''' <param name="PolicyID">PolicyID</param>
		''' <remarks></remarks>
		Public Function HasPolicy(ByVal PolicyID As String) As Boolean
			' Check if Admin. If admin, return True without checking
			Dim user As User = UserManager.CurrentUser
			' Admins pass every check, including policy IDs that policies.xml does not define.
			If user IsNot Nothing AndAlso user.IsAdmin Then
				Return True
			End If
            ' Loop through user groups and check if the user group has been given the policy in question
            For Each group As Sysazo.Incentive.Model.UserGroup In user.Groups
                ' One group granting the policy is enough. Groups can only grant a policy, never
                ' deny one.
                If CheckPolicy(group.ID.ToString, PolicyID) Then
                    Return True
                End If
            Next

            ' Check default settings
            If String.IsNullOrEmpty(SettingsManager.Get("policy.usergroup.default")) Then
                ' Default to old functionality if policy.usergroup.default setting doesn't exist
                If Policies Is Nothing OrElse Not Policies.ContainsKey(PolicyID) OrElse Not Policies(PolicyID).IsDefault Then
                    ' Without a "policy.usergroup.default" setting, the XML "default" flag
                    ' decides, and unknown IDs are denied.
                    Return False
                Else
                    Return True
                End If
            Else
                ' When the setting exists, the XML flag is ignored and the setting's list is
                ' checked as if it belonged to a group called "default".
                Return CheckPolicy("default", PolicyID)
            End If
        End Function

        ''' <summary>
        ''' CheckPolicy
        ''' Checks if a usergroup has a specific policy
        ''' </summary>
        ''' <param name="strUsergroupID">UsergroupID</param>
        ''' <param name="strPolicyID">PolicyID</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CheckPolicy(ByVal strUsergroupID As String, ByVal strPolicyID As String) As Boolean
            ' Lookup user group
            Dim strPolicies As String = SettingsManager.Get("policy.usergroup." & strUsergroupID, "")
            ' If the user group has policies
            If Not String.IsNullOrEmpty(strPolicies) Then
                ' Check if policy is in list
                If String.Format(",{0},", strPolicies).IndexOf(String.Format(",{0},", strPolicyID)) > -1 Then
                    ' Both sides are wrapped in commas so only whole IDs match. For example,
                    ' "read,write" becomes ",read,write,", which contains ",write," but not
                    ' ",rite,". Spaces are not trimmed, so "read, write" does not grant "write".
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Array of policies
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Policies() As Dictionary(Of String, PolicyItem)
            Get
                Return m_objPolicies
            End Get
        End Property

        ''' <summary>
        ''' Gets you the name of the policy
        ''' </summary>
        ''' <param name="ID">PolicyID</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetName(ByVal ID As String) As String
            If m_objPolicies.ContainsKey(ID) Then
                ' Check if language is supported
                If m_objPolicies(ID).Name.ContainsKey(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower()) Then
                    Return m_objPolicies(ID).Name(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower())
                Else
                    ' Falls back to the English entry. This throws if the policy has no "en" entry
                    ' and the UI language is not listed.
                    Return m_objPolicies(ID).Name("en")
                End If
            End If
            Return "Unknown"
        End Function

        ''' <summary>
        ''' Get policy description
        ''' </summary>
        ''' <param name="ID">PolicyID</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDescription(ByVal ID As String) As String
            If m_objPolicies.ContainsKey(ID) Then
                ' Check if language is supported
                If m_objPolicies(ID).Name.ContainsKey(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower()) Then
                    ' Testing Name for the language is enough, because Description has the same
                    ' keys.
                    Return m_objPolicies(ID).Description(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower())
                Else
                    Return m_objPolicies(ID).Description("en")
                End If
            End If
            Return "Unknown"
        End Function

		''' <summary>
		''' Populates the internal list of policies
		''' </summary>
		''' <remarks></remarks>
		Private Sub PopulateList()

            ' Create new collection 
            Dim objItems As New Dictionary(Of String, PolicyItem)
            ' Parse inputfile
            If System.Web.HttpContext.Current.Cache("incentivepolicies") Is Nothing AndAlso File.Exists(HttpRuntime.AppDomainAppPath & "App_Data\settings\policies.xml") Then
                Dim objDoc As New XmlDocument
                Try
                    objDoc.Load(HttpRuntime.AppDomainAppPath & "App_Data\settings\policies.xml")
                Catch ex As Exception
                    LoggingManager.Log("Unable to open policies.xml", ex)
                    Exit Sub
                End Try
                ' Loop through settings
                For Each objElement As XmlElement In objDoc.SelectNodes("//policy")
                    ' Only policies with enable="1" are loaded. All others behave as undefined
                    ' here and in HasPolicy.
                    If objElement.GetAttribute("enable") = "1" Then
                        Dim objItem As New PolicyItem
                        objItem.ID = objElement.GetAttribute("id")
                        ' Val returns 0 for an empty or non-numeric value, so a missing "default"
                        ' attribute means the policy is not a default.
                        objItem.IsDefault = Val(objElement.GetAttribute("default")) <> 0
                        objItem.Name = New Dictionary(Of String, String)
                        objItem.Description = New Dictionary(Of String, String)
                        ' Loop through languages
                        For Each objLanguage As XmlElement In objElement.ChildNodes
                            ' A repeated lang within one policy makes Add throw, and the whole
                            ' load is abandoned before anything is cached.
                            objItem.Name.Add(objLanguage.GetAttribute("lang"), objLanguage.InnerText)
                            objItem.Description.Add(objLanguage.GetAttribute("lang"), objLanguage.GetAttribute("description"))
                        Next
                        ' A repeated policy id also makes Add throw and abandons the load.
                        objItems.Add(objItem.ID, objItem)
                    End If
                Next
                ' The file dependency evicts the list when policies.xml changes, so edits are
                ' picked up on the next load. NotRemovable keeps the list in the cache under
                ' memory pressure.
                HttpContext.Current.Cache.Insert("incentivepolicies", objItems, New CacheDependency(HttpRuntime.AppDomainAppPath & "App_Data\settings\policies.xml"), System.Web.Caching.Cache.NoAbsoluteExpiration, System.Web.Caching.Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
            End If
            ' Set object
            m_objPolicies = DirectCast(HttpContext.Current.Cache("incentivepolicies"), Dictionary(Of String, PolicyItem))
		End Sub

        ''' <summary>
        ''' Reads "wiki.defaultaccess" as "group,user,mask" entries separated by ";". For example,
        ''' "5,,3;,12,1" gives group 5 with mask 3 and user 12 with mask 1.
        ''' </summary>
        Public Function GetDefaultWikiAccess() As IList(Of AccessControlEntry)
            Dim arrAce As String() = SettingsManager.Get("wiki.defaultaccess", "").Split( _
                New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

            Dim lstAce As New List(Of AccessControlEntry)

            If arrAce.Length = 0 Then
                ' An empty setting yields one entry with no group, user -1 and Modify.
                lstAce.Add(New AccessControlEntry(Nothing, -1, AccessMask.Write))
            Else
                For Each strAce As String In arrAce
                    If Not String.IsNullOrEmpty(strAce) Then
                        Dim arrAceParts As String() = strAce.Split(New Char() {","c})
                        ' Entries that do not have exactly three parts are skipped. Non-numeric
                        ' IDs, or a mask outside 0 to 255, throw.
                        If arrAceParts.Length = 3 Then
                            Dim intGroupID As Int32? = Nothing
                            If Not arrAceParts(0).Equals("") Then
                                intGroupID = CInt(arrAceParts(0))
                            End If
                            Dim intUserID As Int32? = Nothing
                            If Not arrAceParts(1).Equals("") Then
                                intUserID = CInt(arrAceParts(1))
                            End If
                            lstAce.Add(New AccessControlEntry(intGroupID, intUserID, CType(CByte(arrAceParts(2)), AccessMask)))
                        End If
                    End If
                Next
            End If

            Return lstAce
        End Function

    End Class

End Namespace
