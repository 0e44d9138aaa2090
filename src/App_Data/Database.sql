-- Schema and seed data of the application's SQLite database (App.db beside this file).

CREATE TABLE ValidationScripts (
    ScriptID INTEGER PRIMARY KEY AUTOINCREMENT,
    ScriptName TEXT NOT NULL,
    ScriptDescription TEXT,
    Author TEXT,
    UpdatedBy TEXT,
    LastUpdated DATETIME,
    UsageCount INTEGER NOT NULL DEFAULT 0,
    Inbuilt BOOLEAN NOT NULL DEFAULT 0,
    Script TEXT,
    DefaultScript TEXT
);

CREATE TABLE GridSettings (
    UserID TEXT NOT NULL,
    GridName TEXT NOT NULL,
    ScreenResolution TEXT NOT NULL,
    PageSize INTEGER NOT NULL,
    PRIMARY KEY (UserID, GridName, ScreenResolution)
);

CREATE TABLE SecurityAdminRoles (
    UserID TEXT NOT NULL,
    Role TEXT NOT NULL,
    PRIMARY KEY (UserID, Role)
);

INSERT INTO SecurityAdminRoles (UserID, Role) VALUES ('admin', 'PS PowerShell Scripts');

CREATE TEMP TABLE Seed (ScriptName TEXT, ScriptDescription TEXT, Script TEXT);

INSERT INTO Seed VALUES ('Validate Active Directory Account',
'Binds to the domain with the account''s credentials.',
'param([string]$HostName, [string]$UserName, [string]$CurrentPassword)
$Entry = New-Object System.DirectoryServices.DirectoryEntry("LDAP://$HostName", $UserName, $CurrentPassword)
if ($Entry.distinguishedName) { Write-Output "Success" } else { Write-Output "Failed" }');

INSERT INTO Seed VALUES ('Validate Windows Local Account',
'Checks the credentials of a local account on a Windows host.',
'param([string]$HostName, [string]$UserName, [string]$CurrentPassword)
Add-Type -AssemblyName System.DirectoryServices.AccountManagement
$Context = New-Object System.DirectoryServices.AccountManagement.PrincipalContext("Machine", $HostName)
if ($Context.ValidateCredentials($UserName, $CurrentPassword)) { Write-Output "Success" } else { Write-Output "Failed" }');

INSERT INTO Seed VALUES ('Validate Linux Account',
'Opens an SSH session to the host with the account''s credentials.',
'param([string]$HostName, [string]$UserName, [string]$CurrentPassword)
$Credential = New-Object System.Management.Automation.PSCredential($UserName, (ConvertTo-SecureString $CurrentPassword -AsPlainText -Force))
try { Remove-SSHSession (New-SSHSession -ComputerName $HostName -Credential $Credential -AcceptKey) | Out-Null; Write-Output "Success" } catch { Write-Output "Failed" }');

INSERT INTO Seed VALUES ('Validate SQL Server Account',
'Opens a connection to the SQL Server instance as the SQL login.',
'param([string]$HostName, [string]$UserName, [string]$CurrentPassword)
$Connection = New-Object System.Data.SqlClient.SqlConnection("Server=$HostName;User ID=$UserName;Password=$CurrentPassword")
try { $Connection.Open(); $Connection.Close(); Write-Output "Success" } catch { Write-Output "Failed" }');

INSERT INTO ValidationScripts (ScriptName, ScriptDescription, Author, UpdatedBy, LastUpdated, UsageCount, Inbuilt, Script, DefaultScript)
SELECT ScriptName, ScriptDescription, 'Inbuilt', 'Inbuilt', '2026-08-01 00:00:00', 0, 1, Script, Script FROM Seed;
