Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports _2014AddIns
Imports System.ComponentModel.DataAnnotations


Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

End Class
