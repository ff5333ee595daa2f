CREATE TABLE IF NOT EXISTS badpasswords (
    badpasswordid serial PRIMARY KEY,
    badpassword text NOT NULL
);

CREATE TABLE IF NOT EXISTS systemsettings (
    usepwned boolean NOT NULL
);
INSERT INTO systemsettings (usepwned) SELECT false WHERE NOT EXISTS (SELECT FROM systemsettings);

CREATE TABLE IF NOT EXISTS gridsettings (
    username text,
    gridname text,
    screenresolution text,
    pagesize integer NOT NULL,
    PRIMARY KEY (username, gridname, screenresolution)
);

CREATE TABLE IF NOT EXISTS securityadminroles (
    username text,
    rolename text,
    PRIMARY KEY (username, rolename)
);
