-- The News database for MariaDB, which stands in for SQL Server: the tables, the stored
-- procedures that SqlDataProvider calls, the settings row and one Administrator account.
-- In a procedure a parameter shadows a column of the same name, so columns carry their alias.

CREATE TABLE settings (
  companyname VARCHAR(255) NOT NULL, sitename VARCHAR(255) NOT NULL, siteurl VARCHAR(255) NOT NULL,
  applicationurl VARCHAR(255) NOT NULL, email VARCHAR(255) NOT NULL, mailserver VARCHAR(255) NOT NULL,
  requiresauthentication TINYINT(1) NOT NULL, mailusername VARCHAR(255) NOT NULL,
  mailpassword VARCHAR(255) NOT NULL, notifyeditors TINYINT(1) NOT NULL, notifyadministrators TINYINT(1) NOT NULL
);

CREATE TABLE zones (
  id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255) NOT NULL, description TEXT NOT NULL,
  newsnumber INT NOT NULL, template VARCHAR(255) NOT NULL, fontname VARCHAR(100) NOT NULL,
  fontsize INT NOT NULL, fontcolor VARCHAR(50) NOT NULL, rssenabled TINYINT(1) NOT NULL
);

CREATE TABLE reporters (
  id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255) NOT NULL, email VARCHAR(255) NOT NULL,
  username VARCHAR(100) NOT NULL, password VARCHAR(100) COLLATE utf8mb4_bin NOT NULL,
  status VARCHAR(50) NOT NULL, signature TEXT NOT NULL, phone VARCHAR(100) NOT NULL,
  address TEXT NOT NULL, language VARCHAR(100) NOT NULL
);

CREATE TABLE reporterzones (reporterid INT NOT NULL, zoneid INT NOT NULL, PRIMARY KEY (reporterid, zoneid));

CREATE TABLE news (
  id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255) NOT NULL, source VARCHAR(255) NOT NULL,
  startdate DATETIME NOT NULL, enddate DATETIME NOT NULL, summary TEXT NOT NULL,
  description MEDIUMTEXT NOT NULL, thumbnail VARCHAR(255) NOT NULL, link VARCHAR(500) NOT NULL,
  isactive TINYINT(1) NOT NULL, clicks INT NOT NULL DEFAULT 0, reporterid INT NOT NULL
);

CREATE TABLE newszones (newsid INT NOT NULL, zoneid INT NOT NULL, PRIMARY KEY (newsid, zoneid));

INSERT INTO settings VALUES ('News', 'News', 'http://localhost:8080', 'http://localhost:8080',
  'news@localhost', '127.0.0.1', 0, '', '', 0, 0);
INSERT INTO reporters (name, email, username, password, status, signature, phone, address, language)
  VALUES ('Administrator', 'admin@localhost', 'admin', 'admin', 'Administrator', '', '', '', 'default');

DELIMITER //

-- Settings

CREATE PROCEDURE spGetNewsSettings()
BEGIN
  SELECT s.* FROM settings s LIMIT 1;
END //

CREATE PROCEDURE spUpdateNewsSettings(CompanyName VARCHAR(255), SiteName VARCHAR(255), SiteUrl VARCHAR(255),
  ApplicationUrl VARCHAR(255), Email VARCHAR(255), Mailserver VARCHAR(255), RequiresAuthentication TINYINT(1),
  MailUsername VARCHAR(255), MailPassword VARCHAR(255), NotifyEditors TINYINT(1), NotifyAdministrators TINYINT(1))
BEGIN
  UPDATE settings s SET s.companyname = CompanyName, s.sitename = SiteName, s.siteurl = SiteUrl,
    s.applicationurl = ApplicationUrl, s.email = Email, s.mailserver = Mailserver,
    s.requiresauthentication = RequiresAuthentication, s.mailusername = MailUsername,
    s.mailpassword = MailPassword, s.notifyeditors = NotifyEditors, s.notifyadministrators = NotifyAdministrators;
END //

-- Zones

CREATE PROCEDURE spGetZoneById(Id INT)
BEGIN
  SELECT z.* FROM zones z WHERE z.id = Id;
END //

-- The zone, then its news for the public pages: active and current, newest first, as many as
-- the zone shows.
CREATE PROCEDURE spGetZoneByIdAndZoneNews(Id INT)
BEGIN
  DECLARE shown INT DEFAULT (SELECT z.newsnumber FROM zones z WHERE z.id = Id);
  SELECT z.* FROM zones z WHERE z.id = Id;
  SELECT n.* FROM news n JOIN newszones nz ON nz.newsid = n.id
    WHERE nz.zoneid = Id AND n.isactive = 1 AND n.startdate <= NOW() AND n.enddate >= CURDATE()
    ORDER BY n.startdate DESC, n.id DESC LIMIT shown;
END //

CREATE PROCEDURE spInsertZone(Name VARCHAR(255), Description TEXT, NewsNumber INT, Template VARCHAR(255),
  FontName VARCHAR(100), FontSize INT, FontColor VARCHAR(50), RssEnabled TINYINT(1))
BEGIN
  INSERT INTO zones (name, description, newsnumber, template, fontname, fontsize, fontcolor, rssenabled)
    VALUES (Name, Description, NewsNumber, Template, FontName, FontSize, FontColor, RssEnabled);
END //

CREATE PROCEDURE spUpdateZone(Name VARCHAR(255), Description TEXT, NewsNumber INT, Template VARCHAR(255),
  FontName VARCHAR(100), FontSize INT, FontColor VARCHAR(50), RssEnabled TINYINT(1), Id INT)
BEGIN
  UPDATE zones z SET z.name = Name, z.description = Description, z.newsnumber = NewsNumber,
    z.template = Template, z.fontname = FontName, z.fontsize = FontSize, z.fontcolor = FontColor,
    z.rssenabled = RssEnabled WHERE z.id = Id;
END //

CREATE PROCEDURE spDeleteZone(Id INT)
BEGIN
  DELETE FROM newszones WHERE zoneid = Id;
  DELETE FROM reporterzones WHERE zoneid = Id;
  DELETE FROM zones WHERE zones.id = Id;
END //

CREATE PROCEDURE spGetAllZones()
BEGIN
  SELECT z.* FROM zones z ORDER BY z.name;
END //

-- Reporters

CREATE PROCEDURE spGetReporterById(Id INT)
BEGIN
  SELECT r.* FROM reporters r WHERE r.id = Id;
  SELECT rz.zoneid, z.name FROM reporterzones rz JOIN zones z ON z.id = rz.zoneid WHERE rz.reporterid = Id;
END //

CREATE PROCEDURE spInsertReporter(Name VARCHAR(255), Email VARCHAR(255), Username VARCHAR(100),
  Password VARCHAR(100), Status VARCHAR(50), Signature TEXT, Phone VARCHAR(100), Address TEXT, Language VARCHAR(100))
BEGIN
  INSERT INTO reporters (name, email, username, password, status, signature, phone, address, language)
    VALUES (Name, Email, Username, Password, Status, Signature, Phone, Address, Language);
END //

CREATE PROCEDURE spUpdateReporter(Name VARCHAR(255), Email VARCHAR(255), Username VARCHAR(100),
  Password VARCHAR(100), Status VARCHAR(50), Signature TEXT, Phone VARCHAR(100), Address TEXT,
  Language VARCHAR(100), Id INT)
BEGIN
  UPDATE reporters r SET r.name = Name, r.email = Email, r.username = Username, r.password = Password,
    r.status = Status, r.signature = Signature, r.phone = Phone, r.address = Address, r.language = Language
    WHERE r.id = Id;
END //

CREATE PROCEDURE spDeleteReporter(Id INT)
BEGIN
  DELETE FROM reporterzones WHERE reporterid = Id;
  DELETE FROM reporters WHERE reporters.id = Id;
END //

-- A ReporterId of -1 links the reporter inserted last.
CREATE PROCEDURE spInsertreporterZones(ReporterId INT, ZoneId INT)
BEGIN
  IF ReporterId = -1 THEN
    SET ReporterId = (SELECT MAX(r.id) FROM reporters r);
  END IF;
  INSERT IGNORE INTO reporterzones (reporterid, zoneid) VALUES (ReporterId, ZoneId);
END //

CREATE PROCEDURE spDeletereporterZones(ReporterId INT)
BEGIN
  DELETE FROM reporterzones WHERE reporterzones.reporterid = ReporterId;
END //

CREATE PROCEDURE spLoginReporter(Username VARCHAR(100), Password VARCHAR(100))
BEGIN
  SELECT r.id FROM reporters r WHERE r.username = Username AND r.password = Password;
END //

CREATE PROCEDURE spGetAllReporters()
BEGIN
  SELECT r.* FROM reporters r ORDER BY r.name;
END //

CREATE PROCEDURE spGetAllEditors()
BEGIN
  SELECT r.* FROM reporters r WHERE r.status = 'Editor' ORDER BY r.name;
END //

CREATE PROCEDURE spGetAllAdministrators()
BEGIN
  SELECT r.* FROM reporters r WHERE r.status = 'Administrator' ORDER BY r.name;
END //

-- News

CREATE PROCEDURE spGetNewsById(Id INT)
BEGIN
  SELECT n.* FROM news n WHERE n.id = Id;
  SELECT nz.zoneid, z.name FROM newszones nz JOIN zones z ON z.id = nz.zoneid WHERE nz.newsid = Id;
END //

-- The item if it is in the zone; each read counts one more click.
CREATE PROCEDURE spGetNewsByIdAndZoneId(ZoneId INT, NewsId INT)
BEGIN
  UPDATE news n JOIN newszones nz ON nz.newsid = n.id SET n.clicks = n.clicks + 1
    WHERE n.id = NewsId AND nz.zoneid = ZoneId;
  SELECT n.* FROM news n JOIN newszones nz ON nz.newsid = n.id WHERE n.id = NewsId AND nz.zoneid = ZoneId;
END //

CREATE PROCEDURE spInsertNews(Name VARCHAR(255), Source VARCHAR(255), StartDate DATETIME, EndDate DATETIME,
  Summary TEXT, Description MEDIUMTEXT, Thumbnail VARCHAR(255), Link VARCHAR(500), IsActive TINYINT(1), ReporterId INT)
BEGIN
  INSERT INTO news (name, source, startdate, enddate, summary, description, thumbnail, link, isactive, reporterid)
    VALUES (Name, Source, StartDate, EndDate, Summary, Description, Thumbnail, Link, IsActive, ReporterId);
END //

CREATE PROCEDURE spUpdateNews(Name VARCHAR(255), Source VARCHAR(255), StartDate DATETIME, EndDate DATETIME,
  Summary TEXT, Description MEDIUMTEXT, Thumbnail VARCHAR(255), Link VARCHAR(500), IsActive TINYINT(1),
  ReporterId INT, NewsId INT)
BEGIN
  UPDATE news n SET n.name = Name, n.source = Source, n.startdate = StartDate, n.enddate = EndDate,
    n.summary = Summary, n.description = Description, n.thumbnail = Thumbnail, n.link = Link,
    n.isactive = IsActive, n.reporterid = ReporterId WHERE n.id = NewsId;
END //

CREATE PROCEDURE spDeleteNews(Id INT)
BEGIN
  DELETE FROM newszones WHERE newsid = Id;
  DELETE FROM news WHERE news.id = Id;
END //

-- A NewsId of -1 links the item inserted last.
CREATE PROCEDURE spInsertNewsZones(NewsId INT, ZoneId INT)
BEGIN
  IF NewsId = -1 THEN
    SET NewsId = (SELECT MAX(n.id) FROM news n);
  END IF;
  INSERT IGNORE INTO newszones (newsid, zoneid) VALUES (NewsId, ZoneId);
END //

CREATE PROCEDURE spDeleteNewsZones(NewsId INT)
BEGIN
  DELETE FROM newszones WHERE newszones.newsid = NewsId;
END //

-- The count of all news, then page PageIndex (from 0) of PageSize items, newest first.
CREATE PROCEDURE spGetAllNews(PageIndex INT, PageSize INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT COUNT(*) AS total FROM news;
  SELECT n.* FROM news n ORDER BY n.startdate DESC, n.id DESC LIMIT skipped, PageSize;
END //

DELIMITER ;
