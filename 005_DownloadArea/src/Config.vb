' Holds application-wide default brushes for the work list as publicly settable properties: a
' foreground and background pair each for plain, group and linked rows, plus duplicate,
' double-family and highlight colours. Fixed colours come from Brushes, and the others are built
' once through GetBrush from CConfig defaults. Selected rows use white text on dark grey, except
' the duplicate variants, whose selected text turns black.
Imports System.Windows
Imports System.Windows.Media
Imports VelneZa
Imports WPFCommon

Module Config

	Public Property fgWork As Brush = Brushes.Black
	Public Property fgWorkSelected As Brush = Brushes.White
	Public Property fgWorkGroup As Brush = GetBrush(CConfig.DefaultFontColorGroup)
	Public Property fgWorkGroupSelected As Brush = Brushes.White
	Public Property fgWorkLinked As Brush = GetBrush(CConfig.DefaultFontColorLinked)
	Public Property fgWorkLinkedSelected As Brush = Brushes.White
	Public Property bgWork As Brush = Brushes.White
	Public Property bgWorkSelected As Brush = Brushes.DarkGray
	Public Property bgWorkGroup As Brush = GetBrush(CConfig.DefaultBackColorGroup)
	Public Property bgWorkGroupSelected As Brush = Brushes.DarkGray
	Public Property bgWorkLinked As Brush = GetBrush(CConfig.DefaultBackColorLinked)
	Public Property bgWorkLinkedSelected As Brush = Brushes.DarkGray
	Public Property fgDupSubFam As Brush = Brushes.DarkGray
	Public Property fgDupSubFamSelected As Brush = Brushes.Black
	Public Property fgDupFam As Brush = GetBrush(CConfig.DefaultFontColorSameFamily)
	Public Property fgDupFamSelected As Brush = Brushes.Black
	Public Property fgDoubleFam As Brush = Brushes.Crimson
	Public Property bgDoubleFam As Brush = Brushes.Crimson
	Public Property fgHilit As Brush = GetBrush(CConfig.Highlight1FgColor)
	Public Property bgHilit As Brush = GetBrush(CConfig.Highlight1BgColor)


End Module
