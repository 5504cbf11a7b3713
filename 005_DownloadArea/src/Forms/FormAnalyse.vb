' Declares four extended label controls for the form and, on dispose, releases the designer's
' component container before the base form cleans up.
Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormAnalyse
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         ' Only an explicit dispose releases the container; a finalizer pass (disposing False)
         ' must not touch other managed objects.
         If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
         End If
      Finally
         ' Runs in Finally, so base cleanup still happens if disposing the container throws.
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   ''' <summary>
   ''' WithEvents lets methods bind to these labels' events through Handles clauses.
   ''' </summary>
   Friend WithEvents fam_lblToCtrPrYr As RentaRia.LabelExt
   Friend WithEvents fam_lblCntrYear As RentaRia.LabelExt
   Friend WithEvents fam_lblPatYear As RentaRia.LabelExt
   Friend WithEvents fam_lblToPatPrYr As RentaRia.LabelExt

End Class
End Namespace
