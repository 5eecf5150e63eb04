-- The remote site locations page's database, in its plainest working form. Loaded once, when
-- start.sh creates the database.

CREATE TABLE SiteLocations (
    SiteID serial PRIMARY KEY,
    SiteLocation text NOT NULL,
    RefreshTables boolean NOT NULL DEFAULT FALSE,
    AgentHeartbeatIssue boolean NOT NULL DEFAULT FALSE,
    AgentHealthTooltip text NOT NULL DEFAULT '',
    AgentHeartbeatTime timestamp,
    AgentBuildNo text NOT NULL DEFAULT '',
    InstalledOn text NOT NULL DEFAULT '',
    DiscoveryDuration text NOT NULL DEFAULT '',
    DiscoveryInProgress boolean NOT NULL DEFAULT FALSE,
    AccountHeartbeatDuration text NOT NULL DEFAULT '',
    AccountHeartbeatInProgress boolean NOT NULL DEFAULT FALSE,
    HostHeartbeatDuration text NOT NULL DEFAULT '',
    HostHeartbeatInProgress boolean NOT NULL DEFAULT FALSE,
    PasswordResetDuration text NOT NULL DEFAULT '',
    PasswordResetInProgress boolean NOT NULL DEFAULT FALSE
);

-- The tables that may still refer to a site, and so keep it from being deleted.
CREATE TABLE ADDomains (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE DiscoveryJobs (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE Hosts (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE PasswordLists (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE PrivilegedAccounts (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE RemoteSessionCredentials (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE Reports (ID serial PRIMARY KEY, SiteID integer NOT NULL);
CREATE TABLE ResetTasksQueue (ID serial PRIMARY KEY, SiteID integer NOT NULL);

CREATE TABLE SecurityAdminRoles (
    UserName text NOT NULL,
    RoleName text NOT NULL,
    PRIMARY KEY (UserName, RoleName)
);

CREATE TABLE GridSettings (
    UserName text NOT NULL,
    GridName text NOT NULL,
    ScreenResolution text NOT NULL,
    SettingValue text NOT NULL,
    PRIMARY KEY (UserName, GridName, ScreenResolution)
);

-- Licences held; none ships, and nothing here makes one.
CREATE TABLE Licenses (
    LicenseType text NOT NULL,
    Quantity integer NOT NULL
);

-- The user whom the sign-in stand-in in web.config signs in.
INSERT INTO SecurityAdminRoles (UserName, RoleName) VALUES ('admin', 'RS Site Locations');
