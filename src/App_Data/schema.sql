CREATE TABLE PasswordStrengthPolicies (
    PasswordStrengthPolicyID INTEGER PRIMARY KEY,
    PolicyName NVARCHAR(100) NOT NULL,
    PolicyDescription NVARCHAR(1000),
    MinimumLowerCaseCharacters INT,
    MinimumUpperCaseCharacters INT,
    MinimumNumericCharacters INT,
    MinimumSymbolCharacters INT,
    PreferredPasswordLength INT,
    RequiresUpperAndLowerCase BIT,
    PasswordStrengthCompliance INT,
    ComplianceMandatory BIT,
    CalculationWeightings INT
);
CREATE TABLE PasswordLists (
    PasswordListID INTEGER PRIMARY KEY,
    PasswordList NVARCHAR(255) NOT NULL,
    Description NVARCHAR(1000),
    ImageFileName NVARCHAR(255),
    PasswordStrengthPolicyID INT,
    TreePath NVARCHAR(1000),
    Folder BIT
);
CREATE TABLE SecurityAdministrators (
    UserID NVARCHAR(100),
    Role NVARCHAR(100)
);
CREATE TABLE GridSettings (
    UserID NVARCHAR(100),
    GridName NVARCHAR(100),
    ScreenResolution NVARCHAR(50),
    PageSize INT
);
INSERT INTO PasswordStrengthPolicies VALUES (1, 'Default Policy', 'The policy of every new password list', 1, 1, 1, 0, 12, 1, 2, 0, 5);
