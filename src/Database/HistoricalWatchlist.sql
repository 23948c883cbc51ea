-- HistoricalWatchlist: one row a share and day, inserted by usp_InsertHistoricalPrice.
CREATE TABLE HistoricalPrice (
    SecCde nvarchar(20) NOT NULL,
    [Date] datetime NOT NULL,
    Price int NOT NULL
)
GO
CREATE PROCEDURE usp_InsertHistoricalPrice
    @SecCde nvarchar(20),
    @Date datetime,
    @Price int
AS
BEGIN
    INSERT INTO HistoricalPrice (SecCde, [Date], Price) VALUES (@SecCde, @Date, @Price);
END
GO
