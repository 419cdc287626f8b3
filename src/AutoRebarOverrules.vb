' Attaches the program's custom behaviour to ordinary AutoCAD entities. Rebar uses Polyline,
' marks, calls and SecBars use Line, and SecBar uses DBPoint. Each overrule is limited by an xdata
' filter, so only entities tagged with the matching application name are affected.
' RegisterAllOverrules is the entry point: it checks the Boolean constants, calls the matching
' Register methods, then switches on the global Overrule.Overruling flag, without which no
' registered overrule runs. Each Register method creates one overrule, keeps it in a shared field
' and adds it to the target class's overrule chain, so repeated calls register nothing twice.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class AutoRebarOverrules
	''' <summary>
	''' The constants tested in RegisterAllOverrules decide which overrules it registers, and since
	''' they are Const a change needs a rebuild. With these values rebar gets explode and transform
	''' overrules, mark and call get drawing, explode and deep-clone overrules, and SecBar and
	''' SecBars get only explode.
	''' </summary>
	Private Const boolRebarDrawableOverrule As Boolean = False
	Private Const boolRebarExplodeOverrule As Boolean = True
	Private Const boolRebarPropertiesOverrule As Boolean = False
	Private Const boolRebarTransformByOverrule As Boolean = True
	Private Const boolRebarDeepCloneOverrule As Boolean = False
	Private Const boolRebarOpenOverrule As Boolean = False

	Private Const boolMarkDrawableOverrule As Boolean = True
	Private Const boolMarkExplodeOverrule As Boolean = True
	Private Const boolMarkPropertiesOverrule As Boolean = False
	Private Const boolMarkDeepCloneOverrule As Boolean = True
	Private Const boolMarkOpenOverrule As Boolean = False

	Private Const boolCallDrawableOverrule As Boolean = True
	Private Const boolCallExplodeOverrule As Boolean = True
	Private Const boolCallPropertiesOverrule As Boolean = False
	Private Const boolCallDeepCloneOverrule As Boolean = True

	Private Const boolSecBarDrawableOverrule As Boolean = False
	Private Const boolSecBarExplodeOverrule As Boolean = True

	Private Const boolSecBarsDrawableOverrule As Boolean = False
	Private Const boolSecBarsExplodeOverrule As Boolean = True
	Private Const boolSecBarsPropertiesOverrule As Boolean = False

	''' <summary>
	''' One shared instance per overrule kind. Nothing means that kind is not yet registered, which
	''' is the condition every Register method tests before creating and adding it.
	''' </summary>
	Private Shared mRebarDrawableOverrule As RebarDrawableOverrule
	Private Shared mRebarOsnapOverrule As RebarOsnapOverrule
	Private Shared mRebarExplodeOverrule As RebarExplodeOverrule
	Private Shared mRebarPropertiesOverrule As RebarPropertiesOverrule
	Private Shared mRebarTransformByOverrule As RebarTransformByOverrule
	Private Shared mRebarDeepCloneOverrule As RebarDeepCloneOverrule
	Private Shared mRebarOpenOverrule As RebarOpenOverrule

	Private Shared mMarkDrawableOverrule As MarkDrawableOverrule
	Private Shared mMarkExplodeOverrule As MarkExplodeOverrule
	Private Shared mMarkPropertiesOverrule As MarkPropertiesOverrule
	Private Shared mMarkDeepCloneOverrule As MarkDeepCloneOverrule
	Private Shared mMarkOpenOverrule As MarkOpenOverrule

	Private Shared mCallDrawableOverrule As CallDrawableOverrule
	Private Shared mCallExplodeOverrule As CallExplodeOverrule
	Private Shared mCallPropertiesOverrule As CallPropertiesOverrule
	Private Shared mCallDeepCloneOverrule As CallDeepCloneOverrule

	Private Shared mSecBarDrawableOverrule As SecBarDrawableOverrule
	Private Shared mSecBarExplodeOverrule As SecBarExplodeOverrule

	Private Shared mSecBarsDrawableOverrule As SecBarsDrawableOverrule
	Private Shared mSecBarsExplodeOverrule As SecBarsExplodeOverrule
	Private Shared mSecBarsPropertiesOverrule As SecBarsPropertiesOverrule

	''' <summary>
	''' Registration order matters only within one target class. Each call puts its overrule at the
	''' head of that class's chain, so the Call drawable overrule, added after the Mark one, sits
	''' ahead of it on Line. The xdata filters settle which of them acts on a given line.
	''' </summary>
	Public Shared Sub RegisterAllOverrules()
		' Only compile this section if the corresponding flag is set to True
		If (boolRebarExplodeOverrule) Then
			RegisterRebarExplodeOverrule()
		End If

		If (boolRebarTransformByOverrule) Then
			RegisterRebarTransformByOverrule()
		End If

		' Mark ***********************************************

		If (boolMarkDrawableOverrule) Then
			' Mark, Call and SecBars overrules all target Line and differ only in their xdata
			' filter, so the application name in a line's xdata decides which of them handle it.
			RegisterMarkDrawableOverrule()
		End If

		If (boolMarkExplodeOverrule) Then
			RegisterMarkExplodeOverrule()
		End If

		If (boolMarkDeepCloneOverrule) Then
			RegisterMarkdeepCloneOverrule()
		End If

		' Call ***********************************************

		If (boolCallDrawableOverrule) Then
			RegisterCallDrawableOverrule()
		End If

		If (boolCallExplodeOverrule) Then
			RegisterCallExplodeOverrule()
		End If

		If (boolCallDeepCloneOverrule) Then
			RegisterCallDeepCloneOverrule()
		End If

		' SecBar *********************************************

		If (boolSecBarExplodeOverrule) Then
			' SecBar is the only kind attached to DBPoint rather than to Polyline or Line.
			RegisterSecBarExplodeOverrule()
		End If

		' SecBars ********************************************

		If (boolSecBarsExplodeOverrule) Then
			RegisterSecBarsExplodeOverrule()
		End If

		' This call will make the specified overrules active.
		' We could set this property to false to turn off all
		' overruling, then back to true to re-enable it.
		If Not Overrule.Overruling Then Overrule.Overruling = True
	End Sub

	' Overrule for Rebar

	Protected Friend Shared Sub RegisterRebarDrawableOverrule()
		' This guard makes the method idempotent: a second call finds the field set and returns,
		' so the same instance is never added to the chain twice. Every Register method below
		' follows the same create, add, filter steps.
		If mRebarDrawableOverrule Is Nothing Then
			mRebarDrawableOverrule = New RebarDrawableOverrule()
			' The final False is addAtLast. It places this overrule at the front of the Polyline
			' chain, ahead of overrules added earlier for that class.
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarDrawableOverrule, False)
			' Limits the overrule to polylines whose xdata includes this application name; other
			' polylines keep stock behaviour. Rebar entities must carry xdata under exactly this
			' name for the filter to match.
			mRebarDrawableOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterRebarOsnapOverrule()
		If mRebarOsnapOverrule Is Nothing Then
			mRebarOsnapOverrule = New RebarOsnapOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarOsnapOverrule, False)
			mRebarOsnapOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterRebarExplodeOverrule()
		If mRebarExplodeOverrule Is Nothing Then
			mRebarExplodeOverrule = New RebarExplodeOverrule()
			' RebarExplodeOverrule leaves the result set empty and does not call the base Explode.
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarExplodeOverrule, False)
			mRebarExplodeOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterRebarPropertiesOverrule()
		If mRebarPropertiesOverrule Is Nothing Then
			mRebarPropertiesOverrule = New RebarPropertiesOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarPropertiesOverrule, False)
			mRebarPropertiesOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterRebarTransformByOverrule()
		If mRebarTransformByOverrule Is Nothing Then
			mRebarTransformByOverrule = New RebarTransformByOverrule()
			' RebarTransformByOverrule reads the rebar xdata before the base transform runs, then
			' writes it back afterwards unless the entity is erased.
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarTransformByOverrule, False)
			mRebarTransformByOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterRebarDeepCloneOverrule()
		If mRebarDeepCloneOverrule Is Nothing Then
			mRebarDeepCloneOverrule = New RebarDeepCloneOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarDeepCloneOverrule, False)
			mRebarDeepCloneOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterRebarOpenOverrule()
		If mRebarOpenOverrule Is Nothing Then
			mRebarOpenOverrule = New RebarOpenOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), mRebarOpenOverrule, False)
			mRebarOpenOverrule.SetXDataFilter("AReb.Rebar")
		End If
	End Sub

	' Overrule for Mark

	Protected Friend Shared Sub RegisterMarkDrawableOverrule()
		If mMarkDrawableOverrule Is Nothing Then
			mMarkDrawableOverrule = New MarkDrawableOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mMarkDrawableOverrule, False)
			mMarkDrawableOverrule.SetXDataFilter("AReb.Mark")
		End If
	End Sub

	Protected Friend Shared Sub RegisterMarkExplodeOverrule()
		If mMarkExplodeOverrule Is Nothing Then
			mMarkExplodeOverrule = New MarkExplodeOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mMarkExplodeOverrule, False)
			mMarkExplodeOverrule.SetXDataFilter("AReb.Mark")
		End If
	End Sub

	Protected Friend Shared Sub RegisterMarkPropertiesOverrule()
		If mMarkPropertiesOverrule Is Nothing Then
			mMarkPropertiesOverrule = New MarkPropertiesOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mMarkPropertiesOverrule, False)
			mMarkPropertiesOverrule.SetXDataFilter("AReb.Mark")
		End If
	End Sub

	Protected Friend Shared Sub RegisterMarkdeepCloneOverrule()
		If mMarkDeepCloneOverrule Is Nothing Then
			mMarkDeepCloneOverrule = New MarkDeepCloneOverrule()
			' This registration is what lets a copied mark be added to the linked handles of its
			' rebars and dimension; see MarkDeepCloneOverrule.
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mMarkDeepCloneOverrule, False)
			mMarkDeepCloneOverrule.SetXDataFilter("AReb.Mark")
		End If
	End Sub

	Protected Friend Shared Sub RegisterMarkOpenOverrule()
		If mMarkOpenOverrule Is Nothing Then
			mMarkOpenOverrule = New MarkOpenOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mMarkOpenOverrule, False)
			mMarkOpenOverrule.SetXDataFilter("AReb.Mark")
		End If
	End Sub

	' Overrule for Call

	Protected Friend Shared Sub RegisterCallDrawableOverrule()
		If mCallDrawableOverrule Is Nothing Then
			mCallDrawableOverrule = New CallDrawableOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mCallDrawableOverrule, False)
			mCallDrawableOverrule.SetXDataFilter("AReb.Call")
		End If
	End Sub

	Protected Friend Shared Sub RegisterCallExplodeOverrule()
		If mCallExplodeOverrule Is Nothing Then
			mCallExplodeOverrule = New CallExplodeOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mCallExplodeOverrule, False)
			mCallExplodeOverrule.SetXDataFilter("AReb.Call")
		End If
	End Sub

	Protected Friend Shared Sub RegisterCallPropertiesOverrule()
		If mCallPropertiesOverrule Is Nothing Then
			mCallPropertiesOverrule = New CallPropertiesOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mCallPropertiesOverrule, False)
			mCallPropertiesOverrule.SetXDataFilter("AReb.Call")
		End If
	End Sub

	Protected Friend Shared Sub RegisterCallDeepCloneOverrule()
		If mCallDeepCloneOverrule Is Nothing Then
			mCallDeepCloneOverrule = New CallDeepCloneOverrule()
			' Likewise, a copied call's handle is appended to the linked handles of the mark the
			' original call refers to.
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mCallDeepCloneOverrule, False)
			mCallDeepCloneOverrule.SetXDataFilter("AReb.Call")
		End If
	End Sub

	' Overrule for SecBar

	Protected Friend Shared Sub RegisterSecBarDrawableOverrule()
		If mSecBarDrawableOverrule Is Nothing Then
			mSecBarDrawableOverrule = New SecBarDrawableOverrule()
			' With DBPoint as the target, the SecBar filter is only ever applied to point
			' entities.
			Overrule.AddOverrule(RXObject.GetClass(GetType(DBPoint)), mSecBarDrawableOverrule, False)
			mSecBarDrawableOverrule.SetXDataFilter("AReb.SecBar")
		End If
	End Sub

	Protected Friend Shared Sub RegisterSecBarExplodeOverrule()
		If mSecBarExplodeOverrule Is Nothing Then
			mSecBarExplodeOverrule = New SecBarExplodeOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(DBPoint)), mSecBarExplodeOverrule, False)
			mSecBarExplodeOverrule.SetXDataFilter("AReb.SecBar")
		End If
	End Sub

	' Overrule for SecBars

	Protected Friend Shared Sub RegisterSecBarsDrawableOverrule()
		If mSecBarsDrawableOverrule Is Nothing Then
			mSecBarsDrawableOverrule = New SecBarsDrawableOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mSecBarsDrawableOverrule, False)
			mSecBarsDrawableOverrule.SetXDataFilter("AReb.SecBars")
		End If
	End Sub

	Protected Friend Shared Sub RegisterSecBarsExplodeOverrule()
		If mSecBarsExplodeOverrule Is Nothing Then
			mSecBarsExplodeOverrule = New SecBarsExplodeOverrule()
			' AReb.SecBars is the only thing that separates these lines from mark and call lines,
			' which share the Line target.
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mSecBarsExplodeOverrule, False)
			mSecBarsExplodeOverrule.SetXDataFilter("AReb.SecBars")
		End If
	End Sub

	Protected Friend Shared Sub RegisterSecBarsPropertiesOverrule()
		If mSecBarsPropertiesOverrule Is Nothing Then
			mSecBarsPropertiesOverrule = New SecBarsPropertiesOverrule()
			Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mSecBarsPropertiesOverrule, False)
			mSecBarsPropertiesOverrule.SetXDataFilter("AReb.SecBars")
		End If
	End Sub
End Class
