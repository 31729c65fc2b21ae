' Upgrades the seating chart tables and replaces their layout with a fixed floor plan, as one
' async step of the partial DatabaseVersionCheck class. It first adds style and colour columns to
' SeatingChartDetails and background colour columns to SeatingCharts, filling them with defaults.
' It adds a designer permission column only when that column is missing. It then empties
' SeatingChartDetails and inserts 41 elements in room 1: a FullBarVertical piece ringed by bar
' stools, square, round and diagonal tables, a wall with a row of stools, and a pool table. Any
' failure is logged and passed back to the caller.
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports Amigo.Helpers
Imports PosExtensions.Database.Extensions
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' The steps run in a set order: new columns, defaults, the guarded permission column, a full
    ''' delete and reload of SeatingChartDetails, then a caption reset. The order matters because
    ''' the UPDATE and INSERT statements name StyleKey, FillColor, LineColor and the background
    ''' columns, which exist only after the AddVarCharField calls finish. The method returns no
    ''' value, so success is shown only by finishing without an exception.
    ''' </summary>
    Private Async Function AddSeatingChartDetailsFields() As Task
        ' Every statement sits in one Try, so the first statement that fails skips all the ones
        ' after it.
        Try
            'The down added ones
            Await DatabaseHelpers.AddVarCharField("SeatingChartDetails", "StyleKey", 30)
            ' All three new columns are 30 wide. That is enough for the longest style key used
            ' here, 'SquareTable4Diagonal' at 20 characters, and for colour names such as
            ' 'AntiqueWhite'.
            Await DatabaseHelpers.AddVarCharField("SeatingChartDetails", "FillColor", 30)
            Await DatabaseHelpers.AddVarCharField("SeatingChartDetails", "LineColor", 30)
            ' Gives every existing row a style, colours, a position of 100,100 and a size of 75 by
            ' 75. PositionX, PositionY, ImageW and ImageH are not added in this method, so they
            ' must already exist or this statement throws. There is no WHERE clause, so rows in
            ' every room are affected.
            Await mAdo.SqlExecuteAsync("Update SeatingChartDetails Set StyleKey='Table4', FillColor = 'DodgerBlue', LineColor = 'White', PositionX=100, PositionY=100, ImageW=75, ImageH=75")

            ' SeatingCharts gets a top and bottom background colour pair, and every row gets the
            ' same value, Chocolate, for both.
            Await DatabaseHelpers.AddVarCharField("SeatingCharts", "BackgroundColorTop", 30)
            Await DatabaseHelpers.AddVarCharField("SeatingCharts", "BackgroundColorBottom", 30)
            Await mAdo.SqlExecuteAsync("Update SeatingCharts Set BackgroundColorTop='Chocolate', BackgroundColorBottom = 'Chocolate'")
            ' The column is checked before it is added, and only a newly created column is filled.
            ' Running this again therefore leaves alone any permission values set since then.
            If Not Await DatabaseHelpers.ColumnExists("Permissions", "SeatingChartDesigner") Then
                Await AddIntegerField("Permissions", "SeatingChartDesigner")
                ' Each Permissions row present at this point gets -1 in the new column.
                Await mAdo.SqlExecuteAsync("Update Permissions Set SeatingChartDesigner = -1")
            End If

            ' Removes the rows of every room, not just room 1, so the inserts below give the same
            ' layout whatever the table held before.
            Await mAdo.SqlExecuteAsync("Delete From SeatingChartDetails")

            ' Each INSERT lists the same 22 columns in the same order, so a new column has to be
            ' added to every statement or rely on the database default. Element '1' is a
            ' FullBarVertical 186 wide and 260 high at 360,151, so it spans X 360 to 546 and Y 151
            ' to 411. The stools below are placed against those edges.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('1', 1, 1, 1, 2, 1, 1, 1, 1, 0, 360, 151, 0, 0, 0, 0, 0, 186, 260, 'FullBarVertical', 'Sienna', 'Black')")
            ' Stools '2' and '3' sit at Y 102 with a height of 45, so they end at 147, four short
            ' of the bar's top at 151. Their X values, 411 and 456, are 45 apart, which leaves a
            ' gap of 5 after each 40-wide stool.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('2', 1, 1, 0, 2, 1, 1, 1, 1, 0, 411, 102, 0, 0, 0, 0, 0, 40, 45, 'BarStoolUp', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('3', 1, 1, 0, 2, 1, 1, 1, 1, 0, 456, 102, 0, 0, 0, 0, 0, 40, 45, 'BarStoolUp', 'Gold', 'Black')")
            ' Stools '4' and '5' are the upper corner stools. '4' at X 332 is 45 wide and ends at
            ' 377, and '5' starts at 526, inside the bar's right edge at 546.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('4', 1, 1, 0, 2, 1, 1, 1, 1, 0, 332, 112, 0, 0, 0, 0, 0, 45, 50, 'BarStoolUpLeft', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('5', 1, 1, 0, 2, 1, 1, 1, 1, 0, 526, 112, 0, 0, 0, 0, 0, 45, 50, 'BarStoolUpRight', 'Gold', 'Black')")
            ' Stools '6', '7' and '30' line the left side at X 311 or 312. With widths of 45 or
            ' 46, their right edges fall at 356 or 357, just short of the bar's left edge at 360.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('6', 1, 1, 0, 2, 1, 1, 1, 1, 0, 311, 265, 0, 0, 0, 0, 0, 45, 50, 'BarStoolLeft', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('7', 1, 1, 0, 2, 1, 1, 1, 1, 0, 312, 316, 0, 0, 0, 0, 0, 45, 50, 'BarStoolLeft', 'Gold', 'Black')")
            ' Stools '8', '9' and '31' line the right side at X 548 or 549, just past the bar's
            ' right edge at 546.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('8', 1, 1, 0, 2, 1, 1, 1, 1, 0, 549, 215, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('9', 1, 1, 0, 2, 1, 1, 1, 1, 0, 548, 260, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            ' Stools '10' and '11' mirror '2' and '3' below the bar. They use the same X values,
            ' 411 and 456, at Y 414, three past the bar's bottom edge at 411.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('10', 1, 1, 0, 2, 1, 1, 1, 1, 0, 411, 414, 0, 0, 0, 0, 0, 40, 45, 'BarStoolDown', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('11', 1, 1, 0, 2, 1, 1, 1, 1, 0, 456, 414, 0, 0, 0, 0, 0, 40, 45, 'BarStoolDown', 'Gold', 'Black')")
            ' Elements '12' to '14' form a column of 58 by 58 square tables near X 28 to 30. '12'
            ' uses SquareTable4 and the other two use the diagonal style.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('12', 1, 1, 0, 2, 1, 1, 1, 1, 0, 28, 196, 0, 0, 0, 0, 0, 58, 58, 'SquareTable4', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('13', 1, 1, 0, 2, 1, 1, 1, 1, 0, 30, 297, 0, 0, 0, 0, 0, 58, 58, 'SquareTable4Diagonal', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('14', 1, 1, 0, 2, 1, 1, 1, 1, 0, 30, 363, 0, 0, 0, 0, 0, 58, 58, 'SquareTable4Diagonal', 'DodgerBlue', 'White')")

            ' Element '15' is a Sienna RoundTableBar at 610,503 with a 29 by 37 stool on each
            ' side. '17' at X 576 ends at 605, five short of 610, and '16' at X 673 starts five
            ' past the table's right edge at 668.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('15', 1, 1, 0, 2, 1, 1, 1, 1, 0, 610, 503, 0, 0, 0, 0, 0, 58, 58, 'RoundTableBar', 'Sienna', 'Black')")

            ' Elements '16' and '17' carry ImageOnly 1, as do '1', '32' and '41'. Every other
            ' element has 0.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('16', 1, 1, 1, 2, 1, 1, 1, 1, 0, 673, 515, 0, 0, 0, 0, 0, 29, 37, 'BarStoolRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('17', 1, 1, 1, 2, 1, 1, 1, 1, 0, 576, 515, 0, 0, 0, 0, 0, 29, 37, 'BarStoolLeft', 'Gold', 'Black')")

            ' Elements '18' to '25' form two columns of four RoundTableVertical2 tables, at X 874
            ' to 875 and X 944 to 946. Their rows are 64 or 65 apart (138, 202, 267, 331), which
            ' leaves about 6 between tables that are 58 high.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('18', 1, 1, 0, 2, 1, 1, 1, 1, 0, 874, 138, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('19', 1, 1, 0, 2, 1, 1, 1, 1, 0, 875, 202, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('20', 1, 1, 0, 2, 1, 1, 1, 1, 0, 875, 267, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('21', 1, 1, 0, 2, 1, 1, 1, 1, 0, 875, 331, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('22', 1, 1, 0, 2, 1, 1, 1, 1, 0, 944, 139, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('23', 1, 1, 0, 2, 1, 1, 1, 1, 0, 944, 203, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('24', 1, 1, 0, 2, 1, 1, 1, 1, 0, 945, 266, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('25', 1, 1, 0, 2, 1, 1, 1, 1, 0, 946, 330, 0, 0, 0, 0, 0, 58, 58, 'RoundTableVertical2', 'DodgerBlue', 'White')")

            ' Elements '26' to '29' place RoundTableDiagonal4 tables at X 870 or 950. Two sit near
            ' Y 530 and two near Y 26.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('26', 1, 1, 0, 2, 1, 1, 1, 1, 0, 870, 532, 0, 0, 0, 0, 0, 58, 58, 'RoundTableDiagonal4', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('27', 1, 1, 0, 2, 1, 1, 1, 1, 0, 950, 529, 0, 0, 0, 0, 0, 58, 58, 'RoundTableDiagonal4', 'DodgerBlue', 'White')")
            ' Element '28' is inserted with ShowCaption 0, as is '31'. The final update sets 0 on
            ' every row anyway.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('28', 0, 1, 0, 2, 1, 1, 1, 1, 0, 870, 27, 0, 0, 0, 0, 0, 58, 58, 'RoundTableDiagonal4', 'DodgerBlue', 'White')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('29', 1, 1, 0, 2, 1, 1, 1, 1, 0, 950, 26, 0, 0, 0, 0, 0, 58, 58, 'RoundTableDiagonal4', 'DodgerBlue', 'White')")

            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('30', 1, 1, 0, 2, 1, 1, 1, 1, 0, 311, 219, 0, 0, 0, 0, 0, 46, 40, 'BarStoolLeft', 'Gold', 'Black')")

            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('31', 0, 1, 0, 2, 1, 1, 1, 1, 0, 548, 313, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            ' Element '32' is a Transparent VerticalWall, 36 wide and 370 high, at 781,25, so it
            ' reaches down to Y 395.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('32', 1, 1, 1, 2, 1, 1, 1, 1, 0, 781, 25, 0, 0, 0, 0, 0, 36, 370, 'VerticalWall', 'Transparent', 'AntiqueWhite')")

            ' Stools '33' and '36' to '40' stand at X 740 with a width of 40, so they end at 780,
            ' one short of the wall at 781. Their Y values run from 37 to 350.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('33', 1, 1, 0, 2, 1, 1, 1, 1, 0, 740, 37, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            ' Stools '34' and '35' are the lower corner stools, mirroring '4' and '5' with
            ' down-facing styles at Y 401 and 398.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('34', 1, 1, 0, 2, 1, 1, 1, 1, 0, 335, 401, 0, 0, 0, 0, 0, 45, 50, 'BarStoolDownLeft', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('35', 1, 1, 0, 2, 1, 1, 1, 1, 0, 527, 398, 0, 0, 0, 0, 0, 45, 50, 'BarStoolDownRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('36', 1, 1, 0, 2, 1, 1, 1, 1, 0, 740, 79, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('37', 1, 1, 0, 2, 1, 1, 1, 1, 0, 740, 179, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('38', 1, 1, 0, 2, 1, 1, 1, 1, 0, 740, 219, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('39', 1, 1, 0, 2, 1, 1, 1, 1, 0, 740, 309, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('40', 1, 1, 0, 2, 1, 1, 1, 1, 0, 740, 350, 0, 0, 0, 0, 0, 40, 45, 'BarStoolRight', 'Gold', 'Black')")

            ' Element '41' is the largest piece, a 256 by 138 PoolTable at 21,456. It sits below
            ' the lowest square table, '14', which ends at Y 421.
            Await mAdo.SqlExecuteAsync("Insert Into SeatingChartDetails (TableCaption, ShowCaption, RoomID, ImageOnly, MaximumGuests, Smoking, Window, Booth, Private, ImageId, PositionX, PositionY, FontColor, FontSize, FontBold, FontItalic, AvgTurn, ImageW, ImageH, StyleKey, FillColor, LineColor) VALUES ('41', 1, 1, 1, 2, 1, 1, 1, 1, 0, 21, 456, 0, 0, 0, 0, 0, 256, 138, 'PoolTable', 'DodgerBlue', 'White')")

            ' This runs after every insert, so all 41 rows end with ShowCaption 0 whatever the
            ' inserts gave. Changing ShowCaption in an insert alone has no effect while this
            ' statement remains.
            Await mAdo.SqlExecuteAsync("Update SeatingChartDetails Set ShowCaption = 0")
        Catch ex As Exception
            ' The exception is logged and rethrown, so the caller does not treat the upgrade as
            ' finished when the layout is empty or partial.
            ErrorLog.WriteErrorLog(ex)
            ' A bare Throw passes the same exception object up with its original stack trace,
            ' unlike Throw ex.
            Throw
        End Try
    End Function

End Class
End Namespace
