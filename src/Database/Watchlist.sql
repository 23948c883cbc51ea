-- Watchlist (and WatchlistDev): current and closing prices, one row a symbol in each table.
CREATE TABLE JSEWatchlist (
    Symbol nvarchar(20) NOT NULL PRIMARY KEY,
    ClosePrice decimal(18, 2) NULL,
    LastTradePrice decimal(18, 2) NULL,
    LastTradeTime datetime NULL,
    HighPrice decimal(18, 2) NULL,
    LowPrice decimal(18, 2) NULL,
    TotalVolume bigint NULL,
    lastUpdated datetime NULL
)
GO
CREATE TABLE JSEWatchlistdelayed15 (
    Symbol nvarchar(20) NOT NULL PRIMARY KEY,
    ClosePrice decimal(18, 2) NULL,
    LastTradePrice decimal(18, 2) NULL,
    LastTradeTime datetime NULL,
    HighPrice decimal(18, 2) NULL,
    LowPrice decimal(18, 2) NULL,
    TotalVolume bigint NULL,
    lastUpdated datetime NULL
)
GO
CREATE PROCEDURE prideDorUpdateJSEWatchlistAndDelayed
    @Symbol nvarchar(20),
    @LastTradeTime datetime,
    @LastTradePrice decimal(18, 2),
    @HighPrice decimal(18, 2),
    @LowPrice decimal(18, 2),
    @TotalVolume bigint
AS
BEGIN
    UPDATE JSEWatchlist SET LastTradeTime = @LastTradeTime, LastTradePrice = @LastTradePrice, HighPrice = @HighPrice, LowPrice = @LowPrice, TotalVolume = @TotalVolume, lastUpdated = @LastTradeTime WHERE Symbol = @Symbol;
    UPDATE JSEWatchlistdelayed15 SET LastTradeTime = @LastTradeTime, LastTradePrice = @LastTradePrice, HighPrice = @HighPrice, LowPrice = @LowPrice, TotalVolume = @TotalVolume, lastUpdated = @LastTradeTime WHERE Symbol = @Symbol;
END
GO
