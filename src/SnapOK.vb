' A form for browsing a drive and folder and working with a list of files, with helpers that build
' strings for output. Choosing a drive in Drive1 sets Dir1's path. A change in Dir1 points
' File1Leggi at that folder, makes it the process's current directory and empties File1. Both
' steps reset Sorgente and Destinazione to empty. The select-all menu item toggles every File1
' entry and keeps its on/off state in its own caption, while MyTagg fills a lookup table of HTML
' tag and script-keyword strings.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Namespace Snap
Partial Friend Class SnapOK
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Its caption is the only record of whether the next click selects or deselects, so any code
	''' that changes the text also changes what the click does.
	''' </summary>
	Public WithEvents mnuSeleziona As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Drive1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Public WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	''' <summary>
	''' Plain list, separate from File1Leggi. Dir1_Change empties it and mnuSeleziona_Click selects
	''' or deselects all of its items.
	''' </summary>
	Public WithEvents File1 As System.Windows.Forms.ListBox
	''' <summary>
	''' File list that follows the folder chosen in Dir1; Dir1_Change sets its Path and then
	''' refreshes it.
	''' </summary>
	Public WithEvents File1Leggi As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	''' <summary>
	''' Sorgente and Destinazione are both reset to empty whenever the drive or folder changes, so
	''' neither keeps a value across a folder switch.
	''' </summary>
	Dim Sorgente As Object
	Dim Destinazione As String
	Dim Vettore As Object
	''' <summary>
	''' Late-bound Object; ErroreVal reads its last two characters and, when asked, cuts it down to
	''' them.
	''' </summary>
	Dim Criterio As Object
	Dim I As Object
	Dim L As Object
	Dim C As Integer
	''' <summary>
	''' First index is the entry number from 1 to MyTagConto, second index 1 is the text and 2 its
	''' character count; MyTagg writes no row or column 0.
	''' </summary>
	Dim MyTag(,) As Object
	''' <summary>
	''' Number of entries MyTagg writes, set to 267 at its end.
	''' </summary>
	Dim MyTagConto As Long
	
	''' <summary>
	''' Fills rows 1 to 267 of MyTag without resizing it, so MyTag must already have bounds of at
	''' least (267, 2) before this runs. Column 2 is the exact length of column 1; for example
	''' "&lt;!DOCTYPE" plus ChrW(160) counts 10 because the non-breaking space is one character.
	''' </summary>
	Private Sub MyTagg()
		' Entry 1 opens an HTML comment and entry 250 closes it, so the comment markers bracket
		' the whole tag list.
		MyTag(1, 1) = "<!--" : MyTag(1, 2) = 4
		' The DOCTYPE entries end in ChrW(160), not an ordinary space, so they only match text
		' carrying that exact character.
		MyTag(2, 1) = "<!DOCTYPE" & ChrW(160) : MyTag(2, 2) = 10
		MyTag(3, 1) = "</!DOCTYPE>" & ChrW(160) : MyTag(3, 2) = 12
		MyTag(4, 1) = "</a>" : MyTag(4, 2) = 4
		MyTag(5, 1) = "</abbr>" : MyTag(5, 2) = 7
		MyTag(6, 1) = "</acronym>" : MyTag(6, 2) = 10
		MyTag(7, 1) = "</address>" : MyTag(7, 2) = 10
		MyTag(8, 1) = "</applet>" : MyTag(8, 2) = 9
		MyTag(9, 1) = "</area>" : MyTag(9, 2) = 7
		MyTag(10, 1) = "</article>" : MyTag(10, 2) = 10
		MyTag(11, 1) = "</aside>" : MyTag(11, 2) = 8
		MyTag(12, 1) = "</audio>" : MyTag(12, 2) = 8
		MyTag(13, 1) = "</b>" : MyTag(13, 2) = 4
		MyTag(14, 1) = "</base>" : MyTag(14, 2) = 7
		MyTag(15, 1) = "</basefont>" : MyTag(15, 2) = 11
		MyTag(16, 1) = "</bdi>" : MyTag(16, 2) = 6
		MyTag(17, 1) = "</bdo>" : MyTag(17, 2) = 6
		MyTag(18, 1) = "</big>" : MyTag(18, 2) = 6
		MyTag(19, 1) = "</blockquote>" : MyTag(19, 2) = 13
		MyTag(20, 1) = "</body>" : MyTag(20, 2) = 7
		MyTag(21, 1) = "</br>" : MyTag(21, 2) = 5
		MyTag(22, 1) = "</button>" : MyTag(22, 2) = 9
		MyTag(23, 1) = "</canvas>" : MyTag(23, 2) = 9
		MyTag(24, 1) = "</caption>" : MyTag(24, 2) = 10
		MyTag(25, 1) = "</center>" : MyTag(25, 2) = 9
		MyTag(26, 1) = "</cite>" : MyTag(26, 2) = 7
		MyTag(27, 1) = "</code>" : MyTag(27, 2) = 7
		MyTag(28, 1) = "</col>" : MyTag(28, 2) = 6
		MyTag(29, 1) = "</colgroup>" : MyTag(29, 2) = 11
		MyTag(30, 1) = "</data>" : MyTag(30, 2) = 7
		MyTag(31, 1) = "</datalist>" : MyTag(31, 2) = 11
		MyTag(32, 1) = "</dd>" : MyTag(32, 2) = 5
		' Entries 57 and 58 hold the same text, as do 180 and 181, so a scan over the table meets
		' "</head>" and "<head" twice each.
		MyTag(33, 1) = "</del>" : MyTag(33, 2) = 6
		MyTag(34, 1) = "</details>" : MyTag(34, 2) = 10
		MyTag(35, 1) = "</dfn>" : MyTag(35, 2) = 6
		MyTag(36, 1) = "</dialog>" : MyTag(36, 2) = 9
		MyTag(37, 1) = "</dir>" : MyTag(37, 2) = 6
		MyTag(38, 1) = "</div>" : MyTag(38, 2) = 6
		MyTag(39, 1) = "</dl>" : MyTag(39, 2) = 5
		MyTag(40, 1) = "</dt>" : MyTag(40, 2) = 5
		MyTag(41, 1) = "</em>" : MyTag(41, 2) = 5
		MyTag(42, 1) = "</embed>" : MyTag(42, 2) = 8
		MyTag(43, 1) = "</fieldset>" : MyTag(43, 2) = 11
		MyTag(44, 1) = "</figcaption>" : MyTag(44, 2) = 13
		MyTag(45, 1) = "</figure>" : MyTag(45, 2) = 9
		MyTag(46, 1) = "</font>" : MyTag(46, 2) = 7
		MyTag(47, 1) = "</footer>" : MyTag(47, 2) = 9
		MyTag(48, 1) = "</form>" : MyTag(48, 2) = 7
		MyTag(49, 1) = "</frame>" : MyTag(49, 2) = 8
		MyTag(50, 1) = "</frameset>" : MyTag(50, 2) = 11
		' Entries 51 to 55 end in a space, which is why their counts are 6 while "</h6>" on entry
		' 56 counts 5.
		MyTag(51, 1) = "</h1> " : MyTag(51, 2) = 6
		MyTag(52, 1) = "</h2> " : MyTag(52, 2) = 6
		MyTag(53, 1) = "</h3> " : MyTag(53, 2) = 6
		MyTag(54, 1) = "</h4> " : MyTag(54, 2) = 6
		MyTag(55, 1) = "</h5> " : MyTag(55, 2) = 6
		MyTag(56, 1) = "</h6>" : MyTag(56, 2) = 5
		MyTag(57, 1) = "</head>" : MyTag(57, 2) = 7
		MyTag(58, 1) = "</head>" : MyTag(58, 2) = 7
		MyTag(59, 1) = "</header>" : MyTag(59, 2) = 9
		MyTag(60, 1) = "</hr>" : MyTag(60, 2) = 5
		MyTag(61, 1) = "</html>" : MyTag(61, 2) = 7
		MyTag(62, 1) = "</i>" : MyTag(62, 2) = 4
		MyTag(63, 1) = "</iframe>" : MyTag(63, 2) = 9
		MyTag(64, 1) = "</img>" : MyTag(64, 2) = 6
		MyTag(65, 1) = "</input>" : MyTag(65, 2) = 8
		MyTag(66, 1) = "</ins>" : MyTag(66, 2) = 6
		MyTag(67, 1) = "</kbd>" : MyTag(67, 2) = 6
		MyTag(68, 1) = "</label>" : MyTag(68, 2) = 8
		MyTag(69, 1) = "</legend>" : MyTag(69, 2) = 9
		MyTag(70, 1) = "</li>" : MyTag(70, 2) = 5
		MyTag(71, 1) = "</link>" : MyTag(71, 2) = 7
		MyTag(72, 1) = "</main>" : MyTag(72, 2) = 7
		MyTag(73, 1) = "</map>" : MyTag(73, 2) = 6
		MyTag(74, 1) = "</mark>" : MyTag(74, 2) = 7
		MyTag(75, 1) = "</meta>" : MyTag(75, 2) = 7
		MyTag(76, 1) = "</meter>" : MyTag(76, 2) = 8
		MyTag(77, 1) = "</nav>" : MyTag(77, 2) = 6
		MyTag(78, 1) = "</noframes>" : MyTag(78, 2) = 11
		MyTag(79, 1) = "</noscript>" : MyTag(79, 2) = 11
		MyTag(80, 1) = "</object>" : MyTag(80, 2) = 9
		MyTag(81, 1) = "</ol>" : MyTag(81, 2) = 5
		MyTag(82, 1) = "</optgroup>" : MyTag(82, 2) = 11
		MyTag(83, 1) = "</option>" : MyTag(83, 2) = 9
		MyTag(84, 1) = "</output>" : MyTag(84, 2) = 9
		MyTag(85, 1) = "</p>" : MyTag(85, 2) = 4
		MyTag(86, 1) = "</param>" : MyTag(86, 2) = 8
		MyTag(87, 1) = "</picture>" : MyTag(87, 2) = 10
		MyTag(88, 1) = "</pre>" : MyTag(88, 2) = 6
		MyTag(89, 1) = "</progress>" : MyTag(89, 2) = 11
		MyTag(90, 1) = "</q>" : MyTag(90, 2) = 4
		MyTag(91, 1) = "</rp>" : MyTag(91, 2) = 5
		MyTag(92, 1) = "</rt>" : MyTag(92, 2) = 5
		MyTag(93, 1) = "</ruby>" : MyTag(93, 2) = 7
		MyTag(94, 1) = "</s>" : MyTag(94, 2) = 4
		MyTag(95, 1) = "</samp>" : MyTag(95, 2) = 7
		MyTag(96, 1) = "</script>" : MyTag(96, 2) = 9
		MyTag(97, 1) = "</section>" : MyTag(97, 2) = 10
		MyTag(98, 1) = "</select>" : MyTag(98, 2) = 9
		MyTag(99, 1) = "</small>" : MyTag(99, 2) = 8
		MyTag(100, 1) = "</source>" : MyTag(100, 2) = 9
		MyTag(101, 1) = "</span>" : MyTag(101, 2) = 7
		MyTag(102, 1) = "</strike>" : MyTag(102, 2) = 9
		MyTag(103, 1) = "</strong>" : MyTag(103, 2) = 9
		MyTag(104, 1) = "</style>" : MyTag(104, 2) = 8
		MyTag(105, 1) = "</sub>" : MyTag(105, 2) = 6
		MyTag(106, 1) = "</summary>" : MyTag(106, 2) = 10
		MyTag(107, 1) = "</sup>" : MyTag(107, 2) = 6
		MyTag(108, 1) = "</svg>" : MyTag(108, 2) = 6
		MyTag(109, 1) = "</table>" : MyTag(109, 2) = 8
		MyTag(110, 1) = "</tbody>" : MyTag(110, 2) = 8
		MyTag(111, 1) = "</td>" : MyTag(111, 2) = 5
		MyTag(112, 1) = "</template>" : MyTag(112, 2) = 11
		MyTag(113, 1) = "</textarea>" : MyTag(113, 2) = 11
		MyTag(114, 1) = "</tfoot>" : MyTag(114, 2) = 8
		MyTag(115, 1) = "</th>" : MyTag(115, 2) = 5
		MyTag(116, 1) = "</thead>" : MyTag(116, 2) = 8
		MyTag(117, 1) = "</time>" : MyTag(117, 2) = 7
		MyTag(118, 1) = "</title>" : MyTag(118, 2) = 8
		MyTag(119, 1) = "</tr>" : MyTag(119, 2) = 5
		MyTag(120, 1) = "</track>" : MyTag(120, 2) = 8
		MyTag(121, 1) = "</tt>" : MyTag(121, 2) = 5
		MyTag(122, 1) = "</u>" : MyTag(122, 2) = 4
		MyTag(123, 1) = "</ul>" : MyTag(123, 2) = 5
		MyTag(124, 1) = "</var>" : MyTag(124, 2) = 6
		MyTag(125, 1) = "</video>" : MyTag(125, 2) = 8
		MyTag(126, 1) = "</wbr>" : MyTag(126, 2) = 6
		' From here on the opening tags carry no closing ">", so each one is a prefix that also
		' matches tags followed by attributes, such as "<a" in "<a href"; the count is the prefix
		' length.
		MyTag(127, 1) = "<a" : MyTag(127, 2) = 2
		MyTag(128, 1) = "<abbr" : MyTag(128, 2) = 5
		MyTag(129, 1) = "<acronym" : MyTag(129, 2) = 8
		MyTag(130, 1) = "<address" : MyTag(130, 2) = 8
		MyTag(131, 1) = "<applet" : MyTag(131, 2) = 7
		MyTag(132, 1) = "<area" : MyTag(132, 2) = 5
		MyTag(133, 1) = "<article" : MyTag(133, 2) = 8
		MyTag(134, 1) = "<aside" : MyTag(134, 2) = 6
		MyTag(135, 1) = "<audio" : MyTag(135, 2) = 6
		MyTag(136, 1) = "<b" : MyTag(136, 2) = 2
		MyTag(137, 1) = "<base" : MyTag(137, 2) = 5
		MyTag(138, 1) = "<basefont" : MyTag(138, 2) = 9
		MyTag(139, 1) = "<bdi" : MyTag(139, 2) = 4
		MyTag(140, 1) = "<bdo" : MyTag(140, 2) = 4
		MyTag(141, 1) = "<big" : MyTag(141, 2) = 4
		MyTag(142, 1) = "<blockquote" : MyTag(142, 2) = 11
		MyTag(143, 1) = "<body" : MyTag(143, 2) = 5
		MyTag(144, 1) = "<br" : MyTag(144, 2) = 3
		MyTag(145, 1) = "<button" : MyTag(145, 2) = 7
		MyTag(146, 1) = "<canvas" : MyTag(146, 2) = 7
		MyTag(147, 1) = "<caption" : MyTag(147, 2) = 8
		MyTag(148, 1) = "<center" : MyTag(148, 2) = 7
		MyTag(149, 1) = "<cite" : MyTag(149, 2) = 5
		MyTag(150, 1) = "<code" : MyTag(150, 2) = 5
		MyTag(151, 1) = "<col" : MyTag(151, 2) = 4
		MyTag(152, 1) = "<colgroup" : MyTag(152, 2) = 9
		MyTag(153, 1) = "<data" : MyTag(153, 2) = 5
		MyTag(154, 1) = "<datalist" : MyTag(154, 2) = 9
		MyTag(155, 1) = "<dd" : MyTag(155, 2) = 3
		MyTag(156, 1) = "<del" : MyTag(156, 2) = 4
		MyTag(157, 1) = "<details" : MyTag(157, 2) = 8
		MyTag(158, 1) = "<dfn" : MyTag(158, 2) = 4
		MyTag(159, 1) = "<dialog" : MyTag(159, 2) = 7
		MyTag(160, 1) = "<dir" : MyTag(160, 2) = 4
		MyTag(161, 1) = "<div" : MyTag(161, 2) = 4
		MyTag(162, 1) = "<dl" : MyTag(162, 2) = 3
		MyTag(163, 1) = "<dt" : MyTag(163, 2) = 3
		MyTag(164, 1) = "<em" : MyTag(164, 2) = 3
		MyTag(165, 1) = "<embed" : MyTag(165, 2) = 6
		MyTag(166, 1) = "<fieldset" : MyTag(166, 2) = 9
		MyTag(167, 1) = "<figcaption" : MyTag(167, 2) = 11
		MyTag(168, 1) = "<figure" : MyTag(168, 2) = 7
		MyTag(169, 1) = "<font" : MyTag(169, 2) = 5
		MyTag(170, 1) = "<footer" : MyTag(170, 2) = 7
		MyTag(171, 1) = "<form" : MyTag(171, 2) = 5
		MyTag(172, 1) = "<frame" : MyTag(172, 2) = 6
		MyTag(173, 1) = "<frameset" : MyTag(173, 2) = 9
		MyTag(174, 1) = "<h1" : MyTag(174, 2) = 3
		MyTag(175, 1) = "<h2" : MyTag(175, 2) = 3
		MyTag(176, 1) = "<h3" : MyTag(176, 2) = 3
		MyTag(177, 1) = "<h4" : MyTag(177, 2) = 3
		MyTag(178, 1) = "<h5" : MyTag(178, 2) = 3
		MyTag(179, 1) = "<h6" : MyTag(179, 2) = 3
		MyTag(180, 1) = "<head" : MyTag(180, 2) = 5
		MyTag(181, 1) = "<head" : MyTag(181, 2) = 5
		MyTag(182, 1) = "<header" : MyTag(182, 2) = 7
		MyTag(183, 1) = "<hr" : MyTag(183, 2) = 3
		MyTag(184, 1) = "<html" : MyTag(184, 2) = 5
		MyTag(185, 1) = "<i" : MyTag(185, 2) = 2
		MyTag(186, 1) = "<iframe" : MyTag(186, 2) = 7
		MyTag(187, 1) = "<img" : MyTag(187, 2) = 4
		MyTag(188, 1) = "<input" : MyTag(188, 2) = 6
		MyTag(189, 1) = "<ins" : MyTag(189, 2) = 4
		MyTag(190, 1) = "<kbd" : MyTag(190, 2) = 4
		MyTag(191, 1) = "<label" : MyTag(191, 2) = 6
		MyTag(192, 1) = "<legend" : MyTag(192, 2) = 7
		MyTag(193, 1) = "<li" : MyTag(193, 2) = 3
		MyTag(194, 1) = "<link" : MyTag(194, 2) = 5
		MyTag(195, 1) = "<main" : MyTag(195, 2) = 5
		MyTag(196, 1) = "<map" : MyTag(196, 2) = 4
		MyTag(197, 1) = "<mark" : MyTag(197, 2) = 5
		MyTag(198, 1) = "<meta" : MyTag(198, 2) = 5
		MyTag(199, 1) = "<meter" : MyTag(199, 2) = 6
		MyTag(200, 1) = "<nav" : MyTag(200, 2) = 4
		MyTag(201, 1) = "<noframes" : MyTag(201, 2) = 9
		MyTag(202, 1) = "<noscript" : MyTag(202, 2) = 9
		MyTag(203, 1) = "<object" : MyTag(203, 2) = 7
		MyTag(204, 1) = "<ol" : MyTag(204, 2) = 3
		MyTag(205, 1) = "<optgroup" : MyTag(205, 2) = 9
		MyTag(206, 1) = "<option" : MyTag(206, 2) = 7
		MyTag(207, 1) = "<output" : MyTag(207, 2) = 7
		MyTag(208, 1) = "<p" : MyTag(208, 2) = 2
		MyTag(209, 1) = "<param" : MyTag(209, 2) = 6
		MyTag(210, 1) = "<picture" : MyTag(210, 2) = 8
		MyTag(211, 1) = "<pre" : MyTag(211, 2) = 4
		MyTag(212, 1) = "<progress" : MyTag(212, 2) = 9
		MyTag(213, 1) = "<q" : MyTag(213, 2) = 2
		MyTag(214, 1) = "<rp" : MyTag(214, 2) = 3
		MyTag(215, 1) = "<rt" : MyTag(215, 2) = 3
		MyTag(216, 1) = "<ruby" : MyTag(216, 2) = 5
		MyTag(217, 1) = "<s" : MyTag(217, 2) = 2
		MyTag(218, 1) = "<samp" : MyTag(218, 2) = 5
		MyTag(219, 1) = "<script" : MyTag(219, 2) = 7
		MyTag(220, 1) = "<section" : MyTag(220, 2) = 8
		MyTag(221, 1) = "<select" : MyTag(221, 2) = 7
		MyTag(222, 1) = "<small" : MyTag(222, 2) = 6
		MyTag(223, 1) = "<source" : MyTag(223, 2) = 7
		MyTag(224, 1) = "<span" : MyTag(224, 2) = 5
		MyTag(225, 1) = "<strike" : MyTag(225, 2) = 7
		MyTag(226, 1) = "<strong" : MyTag(226, 2) = 7
		MyTag(227, 1) = "<style" : MyTag(227, 2) = 6
		MyTag(228, 1) = "<sub" : MyTag(228, 2) = 4
		MyTag(229, 1) = "<summary" : MyTag(229, 2) = 8
		MyTag(230, 1) = "<sup" : MyTag(230, 2) = 4
		MyTag(231, 1) = "<svg" : MyTag(231, 2) = 4
		MyTag(232, 1) = "<table" : MyTag(232, 2) = 6
		MyTag(233, 1) = "<tbody" : MyTag(233, 2) = 6
		MyTag(234, 1) = "<td" : MyTag(234, 2) = 3
		MyTag(235, 1) = "<template" : MyTag(235, 2) = 9
		MyTag(236, 1) = "<textarea" : MyTag(236, 2) = 9
		MyTag(237, 1) = "<tfoot" : MyTag(237, 2) = 6
		MyTag(238, 1) = "<th" : MyTag(238, 2) = 3
		MyTag(239, 1) = "<thead" : MyTag(239, 2) = 6
		MyTag(240, 1) = "<time" : MyTag(240, 2) = 5
		MyTag(241, 1) = "<title" : MyTag(241, 2) = 6
		MyTag(242, 1) = "<tr" : MyTag(242, 2) = 3
		MyTag(243, 1) = "<track" : MyTag(243, 2) = 6
		MyTag(244, 1) = "<tt" : MyTag(244, 2) = 3
		MyTag(245, 1) = "<u" : MyTag(245, 2) = 2
		MyTag(246, 1) = "<ul" : MyTag(246, 2) = 3
		MyTag(247, 1) = "<var" : MyTag(247, 2) = 4
		MyTag(248, 1) = "<video" : MyTag(248, 2) = 6
		MyTag(249, 1) = "<wbr" : MyTag(249, 2) = 4
		MyTag(250, 1) = "-->" : MyTag(250, 2) = 3
		
		' Server-side script delimiters, opening and closing, each two characters long.
		MyTag(251, 1) = "<%" : MyTag(251, 2) = 2
		MyTag(252, 1) = "%>" : MyTag(252, 2) = 2
		
		' Entries 253 to 267 are script keywords and the apostrophe comment marker; no length is
		' written in column 2, so those cells keep whatever they held before, which is Nothing in
		' a freshly sized Object array.
		MyTag(253, 1) = "if"
		MyTag(254, 1) = "else"
		MyTag(255, 1) = "elseif"
		MyTag(256, 1) = "end if"
		MyTag(257, 1) = "do"
		MyTag(258, 1) = "loop"
		MyTag(259, 1) = "for"
		MyTag(260, 1) = "next"
		MyTag(261, 1) = "dim"
		MyTag(262, 1) = "var"
		MyTag(263, 1) = "private"
		MyTag(264, 1) = "public"
		MyTag(265, 1) = "sub"
		MyTag(266, 1) = "function"
		MyTag(267, 1) = "'"
		
		' Must equal the highest row written above; adding an entry means raising this count and
		' the array bounds together.
		MyTagConto = 267
	End Sub
	
	
	''' <summary>
	''' Runs when the folder changes. Any error jumps to L0 and is reported in a message box instead
	''' of being raised.
	''' </summary>
	Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Loading the File1 List with the content of Dir1
		On Error GoTo L0
		Destinazione = ""
		Sorgente = ""
		' Path must be set before Refresh so the list is rebuilt from the new folder.
		File1Leggi.Path = Dir1.Path
		File1Leggi.Refresh()
		' Makes the chosen folder the process's current directory, so relative file names opened
		' later resolve against it.
		ChDir((Dir1.Path))
		' Empties the working list so entries from the previous folder are not carried over.
		File1.Items.Clear()
		Exit Sub
L0: 
		' Error number and description are joined with no separator and shown with the question
		' icon.
		MsgBox(Err.Number & Err.Description, MsgBoxStyle.Question)
	End Sub
	
	
	''' <summary>
	''' Moves Dir1 to the root of the newly chosen drive. A drive that doesn't answer, such as an
	''' empty removable drive, raises an error that is handled below.
	''' </summary>
	Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Setting Dir1 to the current Drive1
		On Error GoTo L0
		Dir1.Path = Drive1.Drive
		Destinazione = ""
		Sorgente = ""
' No Exit Sub comes before this label, so a successful run falls through to it; Err.Number is then
' 0 and the block is skipped.
L0: 
		If Err.Number > 0 Then
			Beep()
			' Warns that the drive isn't responding, titled as a possibly empty drive.
			MsgBox("Verificare il Driver .. non risponde", MsgBoxStyle.Critical, "Driver Vuoto (?)")
			' Switches the selection back to drive C: so the list shows a usable drive after a
			' failure.
			Drive1.Drive = "C:"
			' Continues with the statement after the one that failed, so Sorgente and Destinazione
			' are still cleared.
			Resume Next
		End If
		
		
	End Sub
	
	Private Sub File1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub
	
	''' <summary>
	''' Pads a line number with zeros to six digits and appends five spaces; the number's text
	''' length picks how many zeros go in front. For example, 42 has length 2 and gives "000042"
	''' followed by five spaces, and 0 gives "000000".
	''' </summary>
	Private Function LeggiRiga(ByVal riga As Integer) As String
		On Error Resume Next
		Dim A As String
		Dim G As String
		G = ""
		' Under Option Strict Off, Trim converts the Integer to its text, so A ends up holding the
		' digit count as a string.
		A = Trim(riga)
		A = CStr(Len(A))
		' Lengths above 6 match no case, so G stays empty and the result is only the five spaces.
		Select Case A
			Case "1"
				G = "00000" & riga
			Case "2"
				G = "0000" & riga
			Case "3"
				G = "000" & riga
			Case "4"
				G = "00" & riga
			Case "5"
				G = "0" & riga
			Case "6"
				G = riga
		End Select
		LeggiRiga = G & Space(5)
	End Function
	
	''' <summary>
	''' Returns "&lt;&lt;" followed by one Chr(205) per character of the argument; for example "abc"
	''' gives "&lt;&lt;" plus three Chr(205). The parameter hides the Vettore field, so the field is
	''' neither read nor changed here.
	''' </summary>
	Private Function LeggiVett(ByVal Vettore As String) As String
		Dim I As Integer
		Dim VettString As String
		
		VettString = "<<"
		For I = 1 To Len(Vettore)
			VettString = VettString & Chr(205)
		Next I
		' An empty argument skips the loop and leaves "<<", which this line extends with two
		' Chr(205), so the result always has at least two of them.
		If Trim(VettString) = "<<" Then VettString = "<<" & Chr(205) & Chr(205)
		LeggiVett = VettString
	End Function
	
	''' <summary>
	''' Returns False when the last two characters of Criterio equal Valore and True otherwise.
	''' Criterio needs at least two characters, because with fewer the start position passed to Mid
	''' drops below 1, which Mid rejects.
	''' </summary>
	Private Function ErroreVal(ByVal Valore As String, ByVal F As Boolean) As Boolean
		If Mid(Criterio, Len(Criterio) - 1, 2) = Valore Then
			ErroreVal = False
		Else
			ErroreVal = True
		End If
		' With F True and a match, Criterio is replaced by its last two characters; for example
		' "ab>=" checked against ">=" becomes ">=". With no match, or with F False, Criterio is
		' left unchanged.
		If F = True And ErroreVal = False Then Criterio = Mid(Criterio, Len(Criterio) - 1, 2)
	End Function
	
	Private Sub Intercinema()
	End Sub
	
	''' <summary>
	''' Flips the caption first, then applies the matching state to every item. With an empty list
	''' the loop body never runs, but the caption still flips.
	''' </summary>
	Public Sub mnuSeleziona_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSeleziona.Click
		
		If mnuSeleziona.Text = "Seleziona tutto" Then
			mnuSeleziona.Text = "DeSeleziona tutto"
			For I = 0 To File1.Items.Count - 1
				File1.SetSelected(I, True)
			Next 
		Else
			mnuSeleziona.Text = "Seleziona tutto"
			For I = 0 To File1.Items.Count - 1
				File1.SetSelected(I, False)
			Next 
		End If
	End Sub
	
	
	Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub
	
	
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		
	End Sub
	
	Private Sub PrintCenter(ByRef C As Control, ByRef Txt As String)
	End Sub
	
	Private Sub SnapOK_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		
	End Sub
	
	''' <summary>
	''' Closes this form through the normal close path, so the form's closing events still run.
	''' </summary>
	Public Sub mnuend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuend.Click
		Me.Close()
	End Sub
End Class
End Namespace
