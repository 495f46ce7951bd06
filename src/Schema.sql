-- Applied each time a Model opens its database; creates what is missing and keeps what is there.
CREATE TABLE IF NOT EXISTS shortlist (
	id INTEGER PRIMARY KEY,
	candidateid TEXT,
	displayname TEXT,
	vacancyid TEXT,
	company TEXT,
	username TEXT,
	shortlisted TEXT NOT NULL DEFAULT (date('now')), -- yyyy-MM-dd
	offered INTEGER NOT NULL DEFAULT 0,
	accepted INTEGER NOT NULL DEFAULT 0,
	rejected INTEGER NOT NULL DEFAULT 0,
	withdrawn INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS interview (
	shortlistid INTEGER NOT NULL REFERENCES shortlist (id),
	date TEXT NOT NULL, -- yyyy-MM-dd
	notes TEXT
);
