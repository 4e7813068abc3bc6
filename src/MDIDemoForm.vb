#Region "Imports"

Imports System.Drawing
#End Region

#Region "Document Window Class"

#End Region

#Region "MDI Parent Form Class"

#End Region
