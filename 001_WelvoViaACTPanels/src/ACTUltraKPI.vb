' Provides a KPI display style for ACT panels, identifying itself by style type and name and
' offering itself only to panels whose component carries KPIs. Its component type comes from
' casting the bound component to the ACT data component interface.
Imports Act.Framework
Imports Act.Framework.Base
Imports Act.Framework.Components
Imports Act.Shared
Imports Act.Shared.Enumerations
Imports Act.WelvoVia
Imports Act.WelvoVia.Framework
Imports Act.WelvoVia.Reports
Imports Act.Framework.KeyPerformanceIndicators
Imports WelvoVia.Framework.PanelFramework

Public Class ACTUltraKPI
	Inherits UltraKPIControl

	#Region "Properties"
       Public Overrides ReadOnly Property StyleType() As String
           Get
               Return "KPI"
           End Get
       End Property
	Public Overrides ReadOnly Property StyleName() As String
		Get
			Return "ACTKPI"
		End Get
	End Property
	#End Region

       Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
           If Globals.IsVersionAllowed Then
               ' Because AndAlso binds tighter than OrElse, a panel with no component qualifies;
               ' otherwise it must be an ACT panel with at least one KPI.
               If Panel.Component Is Nothing OrElse _
                   Panel.Component.PanelType = "ACT Panel" AndAlso Panel.Component.KPIs IsNot Nothing AndAlso _
                        Panel.Component.KPIs.Count > 0 Then
                   Return True
               End If
           End If

           Return False
       End Function
       Public ReadOnly Property ComponentType() As Globals.ComponentTypes
           Get
               Return CType(Me.Component, IACTDataComponent).ComponentType
           End Get
       End Property
End Class
