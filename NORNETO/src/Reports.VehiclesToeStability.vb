' Builds DevExpress report sections that describe the surcharge vehicles and the toe stability
' results of one design section. vehicles writes a titled section and adds one subreport per
' vehicle built by vehicle. vehicle stacks labels for the vehicle's type and dimensions, then an
' axle-load table and a per-stage position table, in one report header. Each table is wrapped in
' its own nested subreport. toeStability fills a table from GenerateToeFStable for the section's
' stages and relabels its header row, then repeats this for the right-wall stages when that wall
' applies. Each builder returns Nothing if anything inside its Try block throws.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.Parameters

Partial Module Reports

	Partial Public Class SubReport


		'/////////////////////
		Private Shared Function vehicle(ByRef load As MOD_Surcharges.Vehicle, index As Integer) As XtraReport

			Dim rpt As XtraReport
			Dim header As ReportHeaderBand
			Dim tbHeader As ReportHeaderBand
			' y is the running top offset for the next control in the header band, and r is the
			' row loop index.
			Dim y, r As Integer
			Dim ctl As XRLabel
			Dim tb As XRTable
			Dim sr As XRSubreport
			Dim srpt As XtraReport

			Try

				rpt = New XtraReport
				header = New ReportHeaderBand
				header.Height = 0
				y = 0

				ctl = New XRLabel
				' Type 0 picks Str287, 1 picks Str288, and any other value picks Str289. IIf
				' evaluates every argument, so all three nodes are read each time. index comes
				' from the loop in vehicles, so vehicles are numbered from 0.
				ctl.Text = strings.SelectSingleNode("Str276").InnerText & index & ": " & load.name & ", " & IIf(load.Type = 0, strings.SelectSingleNode("Str287").InnerText, IIf(load.Type = 1, strings.SelectSingleNode("Str288").InnerText, strings.SelectSingleNode("Str289").InnerText))
				ctl.Top = y
				ctl.Left = 16
				ctl.Height = 16
				ctl.Width = 500
				ctl.Font = TABLE_TITLE_FONT
				header.Controls.Add(ctl)
				y += 16

				ctl = New XRLabel
				ctl.Text = strings.SelectSingleNode("Str277").InnerText & load.WheelDiameter & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str278").InnerText & load.WheelThick & " " & GeneralInfo.UnitL
				ctl.Top = y
				ctl.Left = 0
				ctl.Height = SECTION_TEXT_HEIGHT
				ctl.Width = 600
				ctl.Font = SECTION_TEXT_FONT
				header.Controls.Add(ctl)
				y += SECTION_TEXT_HEIGHT

				ctl = New XRLabel
				ctl.Text = strings.SelectSingleNode("Str279").InnerText & load.Width & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str280").InnerText & load.Height & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str281").InnerText & load.Lend & " " & GeneralInfo.UnitL
				ctl.Top = y
				ctl.Left = 0
				ctl.Height = SECTION_TEXT_HEIGHT
				ctl.Width = 600
				ctl.Font = SECTION_TEXT_FONT
				header.Controls.Add(ctl)
				y += SECTION_TEXT_HEIGHT

				ctl = New XRLabel
				ctl.Text = strings.SelectSingleNode("Str282").InnerText & load.Lstart & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str283").InnerText & load.Lfront & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str284").InnerText & load.Ltract & " " & GeneralInfo.UnitL
				ctl.Top = y
				ctl.Left = 0
				ctl.Height = SECTION_TEXT_HEIGHT
				ctl.Width = 600
				ctl.Font = SECTION_TEXT_FONT
				header.Controls.Add(ctl)
				y += SECTION_TEXT_HEIGHT

				ctl = New XRLabel
				ctl.Text = strings.SelectSingleNode("Str285").InnerText
				ctl.Top = y
				ctl.Left = 16
				ctl.Height = 16
				ctl.Width = 500
				ctl.Font = TABLE_TITLE_FONT
				header.Controls.Add(ctl)
				y += 16

				' tabell axle loads
				Dim cw As Integer() = {80, 80, 80, 80}
				Dim headAxleType = strings.SelectSingleNode("Str263").InnerText
				Dim headAxleTypeN = strings.SelectSingleNode("Str264").InnerText
				' cellstr is indexed (column, row). Rows 0 and 1 hold column names and units, and
				' data starts at row 2. For 3 axles the upper bound is 4, giving 5 rows. IsTandem,
				' AxleWidth and AxleOffset need at least as many entries as AxleLoad.
				Dim cellstr(3, load.AxleLoad.Length + 1) As String
				cellstr(0, 0) = "Is tandem"
				cellstr(1, 0) = "Load"
				cellstr(2, 0) = "Width"
				cellstr(3, 0) = "Offset"
				cellstr(0, 1) = headAxleType & "/" & headAxleTypeN
				cellstr(1, 1) = "(" & GeneralInfo.UnitF & ")"
				cellstr(2, 1) = "(" & GeneralInfo.UnitL & ")"
				cellstr(3, 1) = "(" & GeneralInfo.UnitL & ")"


				For r = 0 To load.AxleLoad.GetUpperBound(0)
					cellstr(0, r + 2) = IIf(load.IsTandem(r), headAxleType, headAxleTypeN)
					cellstr(1, r + 2) = load.AxleLoad(r)
					cellstr(2, r + 2) = load.AxleWidth(r)
					cellstr(3, r + 2) = load.AxleOffset(r)
				Next
				' The row count passed here is the axle count plus the two header rows, which
				' matches the size of cellstr.
				tb = Utils.createTable(load.AxleLoad.Length + 1 + 1, 8, cw, cellstr, BorderSide.Left Or BorderSide.Top Or BorderSide.Right Or BorderSide.Bottom, TABLE_FONT, Drawing.Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
				tb.Top = 0
				tb.Left = 0

				' The table gets its own report and is attached through an XRSubreport placed at
				' y. y then advances only 10 past the subreport's top, not by the table's height.
				tbHeader = New ReportHeaderBand
				tbHeader.Height = 0
				tbHeader.Controls.Add(tb)
				srpt = New XtraReport
				srpt.Bands.Add(tbHeader)

				sr = New XRSubreport
				sr.Top = 0 + y
				sr.Height = 0
				sr.ReportSource = srpt
				header.Controls.Add(sr)
				y += 10

				ctl = New XRLabel
				ctl.Text = strings.SelectSingleNode("Str286").InnerText
				ctl.Top = y
				ctl.Left = 16
				ctl.Height = 16
				ctl.Width = 500
				ctl.Font = TABLE_TITLE_FONT
				header.Controls.Add(ctl)
				y += 16


				' tabell
				cw = {80, 80, 80, 80, 80, 80}
				' This table is sized from IsActive, so X, Y, Z and THETA need at least as many
				' entries. The Stage No column shows the zero-based index r.
				cellstr = New String(5, load.IsActive.Length + 1) {}
				cellstr(0, 0) = "Stage No"
				cellstr(1, 0) = "Active"
				cellstr(2, 0) = "X"
				cellstr(3, 0) = "Y"
				cellstr(4, 0) = "Z"
				cellstr(5, 0) = "Theta"

				cellstr(0, 1) = ""
				cellstr(1, 1) = headAxleType & "/" & headAxleTypeN
				cellstr(2, 1) = "(" & GeneralInfo.UnitL & ")"
				cellstr(3, 1) = "(" & GeneralInfo.UnitL & ")"
				cellstr(4, 1) = "(" & GeneralInfo.UnitL & ")"
				cellstr(5, 1) = "degrees"

				For r = 0 To load.IsActive.GetUpperBound(0)
					cellstr(0, r + 2) = r.ToString
					cellstr(1, r + 2) = IIf(load.IsActive(r), headAxleType, headAxleTypeN)
					cellstr(2, r + 2) = load.X(r)
					cellstr(3, r + 2) = load.Y(r)
					cellstr(4, r + 2) = load.Z(r)
					cellstr(5, r + 2) = load.THETA(r)
				Next
				tb = Utils.createTable(load.IsActive.Length + 1 + 1, 8, cw, cellstr, BorderSide.Left Or BorderSide.Top Or BorderSide.Right Or BorderSide.Bottom, TABLE_FONT, Drawing.Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
				tb.Top = 0
				tb.Left = 0

				tbHeader = New ReportHeaderBand
				tbHeader.Height = 0
				tbHeader.Controls.Add(tb)
				srpt = New XtraReport
				srpt.Bands.Add(tbHeader)

				sr = New XRSubreport
				sr.Top = 0 + y
				sr.Height = 0
				sr.ReportSource = srpt
				header.Controls.Add(sr)
				y += 10

				' The header joins rpt only after every control is built. A failure anywhere above
				' returns Nothing rather than a partial report.
				rpt.Bands.Add(header)
				Return rpt

			Catch ex As Exception
				Return Nothing
			End Try


		End Function
		'/////////////////////////////////////
		Public Shared Function vehicles() As XtraReport
			Try
				Dim b As New XtraReportBuilder
				' If Vehicles is an empty array, the loop below adds no subreports. If it is
				' Nothing, GetUpperBound throws and the method returns Nothing.
				Dim loads = MOD_Surcharges.Vehicles
				Dim ctl As XRLabel
				ctl = b.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Vehicles", "title"), SECTION_TITLE_FONT)
				ctl.Borders = BorderSide.Bottom
				ctl.BorderWidth = 2
				b.addSpace(4)
				b.addLines(0, ReportContent.getBlock("Vehicles", "text"), SECTION_TEXT_FONT)

				For ix As Integer = 0 To loads.GetUpperBound(0)
					b.addSubreport(0, vehicle(loads(ix), ix))
				Next

				Return b.getReport()

			Catch ex As Exception
				Return Nothing
			End Try
		End Function

		'/////////////////////////////////////
		Public Shared Function toeStability(dsIndex As Integer) As XtraReport
			Dim b As New XtraReportBuilder
			Dim ctl As XRLabel
			Dim table(,) As String
			Dim ncol As Integer
			Dim col() As Integer


			Try
				ctl = b.addLine(SECTION_TITLE_LEFT, 600, lstr(18), SECTION_TITLE_FONT)
				ctl.Borders = BorderSide.Bottom
				ctl.BorderWidth = 2

				' table is filled by this call and indexed (column, row). If it is left unset,
				' GetUpperBound throws and Nothing is returned.
				Call MOD_GlobalResults.GlobalResultSummary.GenerateToeFStable(DesignSections(dsIndex).Stages, table)

				' col gets ncol + 1 widths, but seven are always written. A table with fewer than
				' seven columns throws here, and the method returns Nothing.
				ncol = table.GetUpperBound(0)
				ReDim col(ncol)
				col(0) = 140
				col(1) = 160
				col(2) = 160
				col(3) = 160
				col(4) = 300
				col(5) = 260
				col(6) = 360

				' Row 0 is then overwritten with the localized column titles, with the first
				' column left blank.
				Utils.addHeaderRow(table)

				table(0, 0) = ""
				table(1, 0) = lstr(482)
				table(2, 0) = lstr(483)
				table(3, 0) = lstr(484)
				table(4, 0) = lstr(485)
				table(5, 0) = lstr(486)
				table(6, 0) = lstr(487)

				b.addSpace(10)
				' This condition must stay the same as the If below, so the title matches whether
				' a right-wall table follows. AndAlso short-circuits, so MyWall is only read
				' when UseRightWall is True.
				b.addLine(16, lstr(IIf(DesignSections(dsIndex).UseRightWall AndAlso DesignSections(dsIndex).MyWall.GetUpperBound(0) > 0, 576, 481)), TABLE_TITLE_FONT)
				b.addTable(0, col, table, BorderSide.Left Or BorderSide.Top Or BorderSide.Right Or BorderSide.Bottom, TABLE_FONT, 1, True)

				' The right-wall table appears only when MyWall has at least two entries. It
				' reuses table and col, refilled from StagesR, with the same widths and titles.
				If DesignSections(dsIndex).UseRightWall AndAlso DesignSections(dsIndex).MyWall.GetUpperBound(0) > 0 Then
					Call MOD_GlobalResults.GlobalResultSummary.GenerateToeFStable(DesignSections(dsIndex).StagesR, table)

					ncol = table.GetUpperBound(0)
					ReDim col(ncol)
					col(0) = 140
					col(1) = 160
					col(2) = 160
					col(3) = 160
					col(4) = 300
					col(5) = 260
					col(6) = 360

					Utils.addHeaderRow(table)

					table(0, 0) = ""
					table(1, 0) = lstr(482)
					table(2, 0) = lstr(483)
					table(3, 0) = lstr(484)
					table(4, 0) = lstr(485)
					table(5, 0) = lstr(486)
					table(6, 0) = lstr(487)

					b.addSpace(10)
					b.addLine(16, lstr(577), TABLE_TITLE_FONT)
					b.addTable(0, col, table, BorderSide.Left Or BorderSide.Top Or BorderSide.Right Or BorderSide.Bottom, TABLE_FONT, 1, True)
				End If


				' getReport returns the builder's stacked title, left-wall table and optional
				' right-wall table.
				Return b.getReport()


			Catch ex As Exception
				Return Nothing
			End Try
		End Function

	End Class

End Module
