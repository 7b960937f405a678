-- Schema and sample data of the Talvedex database (ASP.NET Identity tables, courses and their sessions).
-- Sample sign-in: ana.sousa@formacao.pt / Formacao#2026
CREATE TABLE AspNetRoles (Id NVARCHAR(128) PRIMARY KEY, Name NVARCHAR(256) NOT NULL);
CREATE TABLE users (
    Id NVARCHAR(128) PRIMARY KEY, Email NVARCHAR(256), EmailConfirmed BIT NOT NULL DEFAULT 1,
    PasswordHash NVARCHAR(4000), SecurityStamp NVARCHAR(4000) DEFAULT (lower(hex(randomblob(16)))),
    PhoneNumber NVARCHAR(4000), PhoneNumberConfirmed BIT NOT NULL DEFAULT 0, TwoFactorEnabled BIT NOT NULL DEFAULT 0,
    LockoutEndDateUtc DATETIME, LockoutEnabled BIT NOT NULL DEFAULT 0, AccessFailedCount INT NOT NULL DEFAULT 0,
    UserName NVARCHAR(256) NOT NULL, fullname NVARCHAR(256), Photo NVARCHAR(4000));
CREATE TABLE UsersRole (UserId NVARCHAR(128), RoleId NVARCHAR(128), PRIMARY KEY (UserId, RoleId));
CREATE TABLE AspNetUserClaims (Id INTEGER PRIMARY KEY, UserId NVARCHAR(128) NOT NULL, ClaimType NVARCHAR(4000), ClaimValue NVARCHAR(4000));
CREATE TABLE AspNetUserLogins (LoginProvider NVARCHAR(128), ProviderKey NVARCHAR(128), UserId NVARCHAR(128), PRIMARY KEY (LoginProvider, ProviderKey, UserId));
CREATE TABLE Courses (id INT PRIMARY KEY, name NVARCHAR(200) NOT NULL, status BIT NOT NULL);
CREATE TABLE CoursesSchedule (
    Id INTEGER PRIMARY KEY, CourseId INT NOT NULL, TeacherId NVARCHAR(128) NOT NULL, CourseDate DATE NOT NULL,
    Status BIT NOT NULL, Vacancies INT NOT NULL, Inscriptions INT NOT NULL, Notes NVARCHAR(4000), Local NVARCHAR(200),
    LocalCoordinates GEOGRAPHY, LastModifiedBy NVARCHAR(128), LastModifiedDate DATETIME);

INSERT INTO AspNetRoles VALUES ('8799B02D-8C96-4704-8443-27BE2AF64971', 'Formador'), ('F5118740-97EE-4AFC-A2E0-8CA906B4D29A', 'Coordenador'), ('3C1E0A55-2B7D-4E0F-9F1A-6D2B8C4E5A10', 'Formando');
INSERT INTO users (Id, UserName, Email, fullname, PasswordHash, Photo) VALUES
('5f0c2a8e-1b7d-4c3a-9e21-7a4d6b8c0e11', 'ana.sousa@formacao.pt', 'ana.sousa@formacao.pt', 'Ana Sousa', 'AG0v3B3BO6FDQgblnuvbcCYVYf281xFfUu0qRi5xJq1kUouRjebXncm4x2Yw6hsTkQ==',
 '/9j/4AAQSkZJRgABAQAAAQABAAD/2wBDABQODxIPDRQSEBIXFRQYHjIhHhwcHj0sLiQySUBMS0dARkVQWnNiUFVtVkVGZIhlbXd7gYKBTmCNl4x9lnN+gXz/wAALCAAIAAgBAREA/8QAFAABAAAAAAAAAAAAAAAAAAAAAP/EABcQAAMBAAAAAAAAAAAAAAAAAAAWY6H/2gAIAQEAAD8AKc8P/9k='),
('9b3e7d21-4a6c-4f85-b0d2-3c1e8f5a7b22', 'bruno.costa@formacao.pt', 'bruno.costa@formacao.pt', 'Bruno Costa', 'AOXkmEZs6lOGZ6klvt3AjnqNwfNcbBaijTivlj/o9JTcN/0j0SGsoTNkBDPyvQfaBg==', NULL),
('c4d8f6a3-7e2b-4b19-8d5c-0f9a2e6b1c33', 'carla.matos@formacao.pt', 'carla.matos@formacao.pt', NULL, 'AAyamLv3RLqIBirzgxQLV5VUmm0og8F2xTdr8nAqt4LF2MFMUCKETdfjMLlzMMOIEg==', NULL),
('e1a5c9b7-3d4f-4e6a-a2b8-5d7c9e0f1a44', 'diogo.reis@formacao.pt', 'diogo.reis@formacao.pt', 'Diogo Reis', 'AFAp0fZXuxllDzbPbUX9fKiTm0T/JW8pfVheoBm06VmGK46bDxiSCYprjn/uC2Olow==', NULL);
INSERT INTO UsersRole VALUES ('5f0c2a8e-1b7d-4c3a-9e21-7a4d6b8c0e11', '8799B02D-8C96-4704-8443-27BE2AF64971'),
('9b3e7d21-4a6c-4f85-b0d2-3c1e8f5a7b22', 'F5118740-97EE-4AFC-A2E0-8CA906B4D29A'), ('c4d8f6a3-7e2b-4b19-8d5c-0f9a2e6b1c33', '8799B02D-8C96-4704-8443-27BE2AF64971'),
('e1a5c9b7-3d4f-4e6a-a2b8-5d7c9e0f1a44', '3C1E0A55-2B7D-4E0F-9F1A-6D2B8C4E5A10');
INSERT INTO Courses VALUES (1, 'Primeiros Socorros', 1), (2, 'Excel Avançado', 1), (3, 'Gestão do Tempo', 0);
