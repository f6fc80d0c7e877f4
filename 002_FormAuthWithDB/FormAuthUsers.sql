CREATE DATABASE FormAuthUsers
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
INSERT INTO Users (Name, Password) VALUES ('alice', 'wonderland');
INSERT INTO Users (Name, Password) VALUES ('bob', 'builder');
INSERT INTO Users (Name, Password) VALUES ('Tom & Jerry', 'cheese');
GO
