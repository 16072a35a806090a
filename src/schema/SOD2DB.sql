CREATE TABLE SOD2RecByFennotia (CharName NVARCHAR(50), ServerTime INT, TotalPoint INT, SuccessUser INT, Point INT);
