Imports Act.Framework.ComponentModel

''' <summary>
''' Script for a custom entity form; its load, before-close and field-change overrides are empty, so
''' opening, closing or editing the form runs nothing here.
''' </summary>
Public Class Parts_Script
    Inherits CustomEntityScriptBaseClass

#Region " IScript implementation "

    Public Overrides Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)

    End Sub

    Public Overrides Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)

    End Sub

    Public Overrides Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)

    End Sub

#End Region

#Region " Ctors "

    ''' <summary>
    ''' Create an instance of the Script
    ''' </summary>
    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal SubEntityForm As SubEntityForm, ByVal MetadataManager As MetaDataManager)
        ' The sub-entity form is passed on to the base class along with the other three objects.
        MyBase.New(ACTFwk, ACTUI, SubEntityForm, MetadataManager)

    End Sub

#End Region

End Class
