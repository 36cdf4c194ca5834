' Declares a stored text value with a type code, template name, number and creation time;
' ScriptType lists Meta, CSS, Script and Title, numbered 0 to 3.
Imports Zenvanex.DAL

Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace Script
    Public Enum ScriptType
        Meta
        CSS
        Script
        Title
    End Enum

    Public Interface IScript

#Region "Script 成员"

        Property ID() As Integer

        Property CreationDate() As Date

        Property Val() As String

        Property Type() As Integer

        Property TempName() As String

        Property Num() As Integer
#End Region

    End Interface


End Namespace
