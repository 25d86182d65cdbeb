' Supplies XML layout descriptions for the OD, OG and OP record types and decides whether an
' action is allowed for a super user. GetSchemaByCode maps a code to an element whose field
' children give each member's id, type, start position and length, with an optional required flag
' and regex pattern. SuperUserPermission builds a shared, uppercased list of permitted action ids
' from the OPDictionary resource on its first call and checks every later action against that
' list.
Imports velvatix.Helper

Public Class SchemaProvider

#Region "    Internal methods"

    Friend Shared Function GetSchemaByCode(schemaCode As String) As XElement
        ' Uppercasing makes the literal codes case-insensitive, so "od" or "SchemaOd" both reach
        ' the OD branch; a Nothing code throws NullReferenceException here.
        schemaCode = schemaCode.ToUpper()
        Select Case schemaCode
            ' Each branch accepts a short code, a "SCHEMA"-prefixed code, or the value
            ' ToClassSchemaName returns for the matching type.
            Case "OD", "SCHEMAOD", GetType(OD).ToClassSchemaName()
                Return <OD table="SSINSTAL">
                           <field id="_userId" type="text" start="1" len="5" required="Y" regex="^[A-Za-z0-9]{1,3}$"/>
                           <field id="_name" type="text" start="22" len="25" required="Y"/>
                           <field id="_roleId" type="text" start="107" len="5"/>
                           <field id="_password" type="text" start="200" len="30"/>
                           <field id="_transDrv" type="text" start="269" len="10"/>
                           <field id="_printDrv" type="text" start="58" len="10"/>
                           <field id="_workDrv" type="text" start="76" len="10"/>
                           <field id="_lang" type="text" start="94" len="2"/>
                           <field id="_neverLogin" type="text" start="299" len="1"/>
                           <field id="_suspend" type="text" start="300" len="1" regex="^[C,S,\s]{0,1}$"/>
                           <field id="_email" type="text" start="301" len="50"/>
                           <field id="_emplCode" type="text" start="351" len="15"/>
                           <field id="_LDAPUserId" type="text" start="366" len="50"/>
                           <field id="_defaultDashboard" type="text" start="416" len="15"/>
                           <field id="_isWebUser" type="text" start="431" len="1"/>
                           <field id="_password2" type="text" start="432" len="50"/>
                           <field id="_windowsLiveAccount" type="text" start="482" len="25"/>
                       </OD>
            Case "OG", "SCHEMAOG", GetType(OG).ToClassSchemaName()
                Return <OG table="SSINSTAL">
                           <field id="_roleId" type="text" start="1" len="5"/>
                           <field id="_roleName" type="text" start="22" len="25" required="Y"/>
                           <field id="_passLen" type="int" start="50" len="2" regex="[0-9]{1,2}"/>
                           <field id="_pasInterval" type="int" start="53" len="3" regex="[0-9]{1,3}"/>
                           <field id="_defaultDashboard" type="text" start="56" len="15"/>
                           <field id="_defaultEntity" type="text" start="71" len="5"/>
                           <field id="_overrideClosingPeriod" type="text" start="76" len="1" regex="^[Y,\s]{0,1}$"/>
                           <field id="_overrideClosingDate" type="text" start="77" len="1" regex="^[Y,\s]{0,1}$"/>
                       </OG>
            Case "OP", "SCHEMAOP", GetType(OP).ToClassSchemaName()
                Return <OP table="SSINSTAL">
                           <field id="_roleId" type="text" start="1" len="5" required="Y" regex="[A-Z]"/>
                           <field id="_dtb" type="text" start="6" len="3"/>
                           <field id="_subCode" type="text" start="10" len="1"/>
                           <field id="_defaultPermission" type="text" start="1" len="1"/>
                           <field id="_data" type="text" start="2" len="959"/>
                       </OP>
            ' An unknown code yields a non-null element with no field children rather than
            ' Nothing.
            Case Else
                Return <Empty></Empty>
        End Select
    End Function

#End Region

End Class

Public Class SuperUserPermission

    ''' <summary>
    ''' Filled once on the first call and then shared by every later call for the life of the
    ''' process.
    ''' </summary>
    Private Shared _thelist As List(Of String)

    Public Shared Function isPermited(action As String) As Boolean
        ' An empty or Nothing action is refused without loading the list.
        If String.IsNullOrEmpty(action) Then Return False
        If _thelist Is Nothing Then
            Dim opdata = XElement.Parse(My.Resources.OPDictionary)
            ' Only rows whose super_user attribute equals "Y" in any letter case are kept; rows
            ' without that attribute drop out through the IsNot Nothing check.
            Dim data = From node In opdata.Descendants("row") _
                          Where node.@super_user IsNot Nothing AndAlso node.@super_user.Equals("Y", StringComparison.OrdinalIgnoreCase) _
                          Select node.@id.ToUpper()
            _thelist = data.ToList()
            'because this xml doesn't has the webOP permission, let's insert it manually
            _thelist.Add(String.Format("{0}.{1}", GetType(OD).ToString(), "ResetPassword").ToUpper())
        End If
        ' The action is uppercased and trimmed before lookup, so " od.x " is compared as "OD.X"
        ' against the stored uppercased ids.
        Return _thelist.Contains(action.ToUpper().Trim())
    End Function

End Class
