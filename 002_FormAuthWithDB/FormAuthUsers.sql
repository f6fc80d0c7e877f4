CREATE DATABASE FormAuthUsers
GO
CREATE LOGIN FormAuthWeb WITH PASSWORD = 'Fa7-r4JJJC38RYKDFxNH'
GO
USE FormAuthUsers
GO
CREATE TABLE Users (
	Name varchar(50) NOT NULL PRIMARY KEY,
	Password varchar(50) NOT NULL
)
GO
CREATE PROCEDURE FindUser
	@Name varchar(50),
	@Password varchar(50)
AS
	SELECT COUNT(*) FROM Users WHERE Name = @Name AND Password = @Password
GO
CREATE USER FormAuthWeb FOR LOGIN FormAuthWeb
GRANT EXECUTE ON FindUser TO FormAuthWeb
GO
INSERT INTO Users (Name, Password) VALUES ('alice', 'wonderland');
INSERT INTO Users (Name, Password) VALUES ('bob', 'builder');
INSERT INTO Users (Name, Password) VALUES ('Tom & Jerry', 'cheese');
GO
