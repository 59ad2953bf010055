-- The book search site's database (SQLite): sqlite3 App_Data/books.db < schema.sql
CREATE TABLE BookInfo (
	BookID INTEGER PRIMARY KEY,
	BookName TEXT NOT NULL,
	BookAuthor TEXT NOT NULL,
	Series TEXT NOT NULL,
	content TEXT NOT NULL
);
CREATE TABLE UserInfo (
	UserID TEXT PRIMARY KEY,
	Pass TEXT
);
