/* Schema of the options database (options.db under the user's application data folder), run by
   ExtendedInterface.InitOptionsDB when the file does not exist yet, one statement per semicolon.
   Options: the user's options by name (typ 1 number valN, 2 text valT, 3 memo valM, 4 boolean
   valB). Init: parameters by name (Value, or valStr and valLng). SpecificPaths: paths by name.
   Login: saved user names and passwords. */
CREATE TABLE Options (nme TEXT(253) PRIMARY KEY, typ INTEGER, valN INTEGER, valT TEXT(253), valM TEXT, valB INTEGER);
CREATE TABLE Init (Par TEXT(253) PRIMARY KEY, [Value] TEXT, valStr TEXT, valLng INTEGER);
CREATE TABLE SpecificPaths (pathName TEXT(253) PRIMARY KEY, pathVal TEXT);
CREATE TABLE "Login" ([usrNme] TEXT(253) PRIMARY KEY, [pw] TEXT(253), [tme] TEXT(23));
