Namespace Forms
Partial Class FormAnalyse
  Inherits System.Windows.Forms.Form

  Friend WithEvents fam_tlpCntrYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgCntrYear As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpNudCtrPerYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_nudToCntrYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_nudFromCntrYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_tlpMain As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_tlpPatYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgPatYear As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpNudPatentsPerYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_nudToPatYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_nudFromPatYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_tlpAppYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgAppYear As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpNudAppPerYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_nudToAppYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_nudFromAppYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_tlpFamSegYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgFamSegYear As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpNudFamsPerSegPerYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_nudFromFamSegYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_nudToFamSegYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_tlpFamSegPie As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgFamSegPie As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpTopEv As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgTopEv As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpTopEvYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_tlpNudEvPerYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_nudToEvYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_nudFromEvYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents fam_imgTopEvPerYear As System.Windows.Forms.PictureBox
  Friend WithEvents fam_tlpLegalStatus As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgTopRs As System.Windows.Forms.PictureBox
  Friend WithEvents tlpTopOptions As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents panlSeperatorLineBottom As System.Windows.Forms.Panel
  Friend WithEvents fam_tlpFamSeg As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_imgFamSeg As System.Windows.Forms.PictureBox
  Friend WithEvents fam_comboCountrysPerYear As System.Windows.Forms.ComboBox
  Friend WithEvents fam_tlpCntrPie As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents fam_comboCountrys As System.Windows.Forms.ComboBox
  Friend WithEvents fam_imgCntrCake As System.Windows.Forms.PictureBox
  Friend WithEvents fam_comboApplicantsPerYear As System.Windows.Forms.ComboBox
  Friend WithEvents tabCtrl As System.Windows.Forms.TabControl
  Friend WithEvents tabPgFam As System.Windows.Forms.TabPage
  Friend WithEvents tabPgMem As System.Windows.Forms.TabPage
  Friend WithEvents tlpMain As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents panlSeperatorLineTop As System.Windows.Forms.Panel
  Friend WithEvents mem_tlpMain As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents mem_tlpCntrYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents mem_tlpNudCtrPerYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents mem_nudToCntrYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents mem_nudFromCntrYear As System.Windows.Forms.NumericUpDown
  Friend WithEvents mem_imgCntrYear As System.Windows.Forms.PictureBox
  Friend WithEvents mem_comboCountrysPerYear As System.Windows.Forms.ComboBox
  Friend WithEvents mem_tlpCntrPie As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents mem_comboCountrys As System.Windows.Forms.ComboBox
  Friend WithEvents mem_imgCntrCake As System.Windows.Forms.PictureBox
  Friend WithEvents mem_tlpPatYear As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents mem_imgPatYear As System.Windows.Forms.PictureBox
  Friend WithEvents mem_tlpNudPatentsPerYr As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents mem_nudToPatYear As System.Windows.Forms.NumericUpDown
End Class
End Namespace
