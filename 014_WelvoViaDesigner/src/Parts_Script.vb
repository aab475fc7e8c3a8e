' On an OK close, recalculates three totals for the parent company and writes back any that
' changed: the active parts count, the active static parts count and the active burn parts count.
' The current record is read through GetValue, so its unsaved form edits count, while every other
' sibling is read from its stored values. The company view is then refreshed. The load and
' field-change handlers do nothing.
#Region "Imports"


#End Region

Partial Public Class Parts_Script
Inherits CustomEntityScriptBaseClass
	
	Public Overrides Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)
	End Sub
	
	Public Overrides Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)
		' Any other close reason leaves the company totals untouched.
		If e.CloseReason = "OK" Then
			Dim TotalAESUnitsOnFloor As Integer = 0
            Dim TotalStatic As Integer = 0
            Dim TotalBurn As Integer = 0
			
			For Each CustomSubEntity As Act.Framework.CustomEntities.CustomSubEntity In GetCompanySiblingRecords()
				' IDs are compared as strings to pick out the record open in this form. The
				' current record is counted only if it appears among the siblings.
				If CustomSubEntity.ID.ToString <> Record.ID.ToString Then 
					'get the current sub-entity's values- don't pickup the changes yet
                    Dim currentAESUnitCountValue As Integer = GetSubEntityRecordValue(CustomSubEntity, "Number of Static-Burn")
                    Dim StatusValue As String = GetSubEntityRecordValue(CustomSubEntity, "Status")
                    Dim currentStaticBurnValue As String = GetSubEntityRecordValue(CustomSubEntity, "Static-Burn")
                    If StatusValue = "Active" Then TotalAESUnitsOnFloor += currentAESUnitCountValue
                    ' Example: an Active sibling with Static-Burn "S" and a count of 3 adds 3 to
                    ' the floor total and 3 to the static total. An inactive one adds nothing to
                    ' any total.
                    If StatusValue = "Active" AndAlso currentStaticBurnValue = "S" Then TotalStatic += currentAESUnitCountValue
                    If StatusValue = "Active" AndAlso currentStaticBurnValue = "B" Then TotalBurn += currentAESUnitCountValue
				Else 
                    ' Reads the live form values, so a status or count changed in this session is
                    ' included before it is saved.
                    Dim currentAESUnitCountValue As Integer = GetValue("Number of Static-Burn")
                    Dim StatusValue As String = GetValue("Status")
					Dim currentStaticBurnValue As String = GetValue("Static-Burn")
                    If StatusValue = "Active" Then TotalAESUnitsOnFloor += currentAESUnitCountValue
                    If StatusValue = "Active" AndAlso currentStaticBurnValue = "S" Then TotalStatic += currentAESUnitCountValue
                    If StatusValue = "Active" AndAlso currentStaticBurnValue = "B" Then TotalBurn += currentAESUnitCountValue
				End if
			Next
			
			'Now, add/subtract from company record
			If Not GetCompanyFieldValue("Number of AES Units On the Floor") = TotalAESUnitsOnFloor.ToString then SetCompanyFieldValue("Number of AES Units On the Floor", TotalAESUnitsOnFloor)
            ' The stored value is compared as text with the new total. It is written only when
            ' they differ, which avoids needless updates to the company.
            If Not GetCompanyFieldValue("AES Number of Static") = TotalStatic.ToString Then SetCompanyFieldValue("AES Number of Static", TotalStatic)
            If Not GetCompanyFieldValue("Aes Number of Burn") = TotalBurn.ToString Then SetCompanyFieldValue("Aes Number of Burn", TotalBurn)
			
			' Redraws the current view so the updated company fields appear at once.
			ACTUI.RefreshView(ACTUI.CurrentViewName)
		End If
	End Sub
	
	Public Overrides Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)
	End Sub
	
    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal SubEntityForm As SubEntityForm, ByVal MetadataManager As MetaDataManager)
        MyBase.New(ACTFwk, ACTUI, SubEntityForm, MetadataManager)
    End Sub

End Class
