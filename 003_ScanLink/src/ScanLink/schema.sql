CREATE TABLE mvmt (location nvarchar(10), mvmtnum nvarchar(20), mvmttype nvarchar(10), mvmtstartdate datetime, mvmtenddate datetime, loadname nvarchar(20), sorttype nvarchar(20), sun bit, mon bit, tue bit, wed bit, thu bit, fri bit, sat bit, datacapt bit);
CREATE TABLE sorts (sorttype nvarchar(20));
CREATE TABLE uld (uldid int IDENTITY(1,1) PRIMARY KEY, mvmtnum nvarchar(20), loadname nvarchar(20), sortdate datetime, sorttype nvarchar(20), uldnum nvarchar(20), sealnum nvarchar(20), srv bit, closeuld bit, prcFull int, eventtime datetime, deleteuld bit);
CREATE TABLE pkgs (id int IDENTITY(1,1) PRIMARY KEY, tracknum nvarchar(35), uldnum nvarchar(20), sealnum nvarchar(20), addp bit, remp bit, eventtime datetime);
CREATE TABLE ipkgs (id int IDENTITY(1,1) PRIMARY KEY, tracknum nvarchar(35), statuscode nchar(3), sorttype nvarchar(20), sortdate datetime, eventtime datetime);
CREATE TABLE wpkgs (id int IDENTITY(1,1) PRIMARY KEY, tracknum nvarchar(35), whslocation nvarchar(20), statuscode nchar(3), sorttype nvarchar(20), sortdate datetime, eventtime datetime);
CREATE TABLE epkgs (id int IDENTITY(1,1) PRIMARY KEY, tracknum nvarchar(35), exceptcode nchar(3), sorttype nvarchar(20), sortdate datetime, eventtime datetime);
CREATE TABLE rpkgs (id int IDENTITY(1,1) PRIMARY KEY, tracknum nvarchar(35), statuscode nchar(3), sorttype nvarchar(20), sortdate datetime, eventtime datetime);
CREATE TABLE status (statuscode nchar(3), statusmsg nvarchar(50), beeps nvarchar(5));
CREATE TABLE currstatus (changeid bigint, tracknum nvarchar(35), statuscode nchar(3), reasoncode nvarchar(5), fl3 bit, fl8 bit, fl9 bit, fl10 bit, fl14 bit, eventdate datetime)
