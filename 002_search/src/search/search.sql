-- SQLite schema of the Search program's database: sqlite3 search.db < search.sql
-- Dates are stored as text 'yyyy-mm-dd'.

-- Fields of the criteria tree: Id, field name, caption, table, lookup table.
CREATE TABLE tblOD1 (Id INT PRIMARY KEY, FieldName TEXT, FieldText TEXT, TableName TEXT, TableSprav TEXT);
CREATE TABLE tblOD2 (Id INT PRIMARY KEY, FieldName TEXT, FieldText TEXT, TableName TEXT, TableSprav TEXT);
CREATE TABLE tbl103 (Id INT PRIMARY KEY, FieldName TEXT, FieldText TEXT, TableName TEXT, TableSprav TEXT);

CREATE TABLE Т_ТИТУЛ (Kod INT PRIMARY KEY, Идентиф_номер TEXT, Фамилия TEXT, Имя TEXT, Отчество TEXT, Дата_рожд DATETIME,
  Обл_прож INT, Рн_прож INT, Н_п_прож TEXT, Тел1 TEXT, Дата_ввода_инф DATETIME, Дата_п_к DATETIME, Категория INT,
  УЗ_Тип INT, УЗ_Наимен TEXT, УЗ_Тел TEXT, УЗ_Обл INT, УЗ_Рн INT, Год_ш INT, Уровень_ш INT, Вид_ш INT,
  Специализация_ш INT, Доп_характ_ш TEXT, Награды_ш INT, Поощрения_ш INT, Номер INT, Дата_п DATETIME, Год_ок_ш INT,
  Признак TEXT, Карьера_ш TEXT, Спец_обуч_ш INT, Год_в INT, ВУЗ_Тип INT, ВУЗ_Наимен INT, ВУЗ_Тел TEXT, ВУЗ_Обл INT,
  ВУЗ_Рн INT, Уровень INT, Вид INT, Специализация INT, Доп_характ TEXT, Награды INT, Поощрения INT, Заслуги1 INT,
  Примечания TEXT, Достижения TEXT, Номер_в INT, Дата_в DATETIME, Год_пост INT, Год_ок_в INT, Спец_обуч INT,
  Квалиф TEXT, Карьера_в TEXT, Год_ок_а INT, Карьера_а TEXT, Основ INT, Ходот_орг TEXT, Основ1 INT);
CREATE TABLE Т_РАБОТА (Kod INT, Год INT, Наименов TEXT, Должность TEXT, Р_Обл INT, Р_Рн INT, Тип INT, Отрасль INT);

-- Lookup tables.
CREATE TABLE Soato (OB INT, KRN INT, SEL TEXT, NM TEXT);
CREATE TABLE S_Kategor (Kod INT, Kategor TEXT);
CREATE TABLE S_Tip1 (Kod INT, Tip TEXT);
CREATE TABLE S_Tip2 (Kod INT, Tip TEXT);
CREATE TABLE S_TIP (Kod INT, Tip TEXT);
CREATE TABLE S_Uroven (Kod INT, Uroven TEXT);
CREATE TABLE S_Vid (Kod INT, Vid TEXT);
CREATE TABLE S_Predm (Kod INT, Naimen TEXT);
CREATE TABLE S_Profil (Kod INT, Naimen TEXT);
CREATE TABLE S_Nagrada (Kod INT, Nagrada TEXT);
CREATE TABLE S_Priz (Kod INT, Поощрение TEXT);
CREATE TABLE S_Zaslugi (Kod INT, Zaslugi TEXT);
CREATE TABLE S_SPEC_UZ (Kod INT, Spec TEXT, Ur INT);
CREATE TABLE S_SPEC_VUZ (Kod INT, Spec TEXT, Kvalific TEXT);
CREATE TABLE S_VUZ (Код INT, Наимен TEXT);
CREATE TABLE S_OSNOV (ID INT, NAME TEXT);
CREATE TABLE S_OSNOV1 (ID INT, NAME TEXT);
CREATE TABLE S_OKOGU (Kod INT, Наименование TEXT);
CREATE TABLE S_Protokol (Номер_п INT, Дата_п DATETIME);

-- Cards and their lists.
CREATE TABLE FAMILY (NUM INT, NAME TEXT);
CREATE TABLE PARENTS (NUM INT, NAME TEXT);
CREATE TABLE TIPUVZ (NUM INT, NAME TEXT, idVid INT);
CREATE TABLE DIAGNOZ (NUM INT, NAME TEXT, idSubDIA INT);
CREATE TABLE tbl_FAMILY (NUM INT, FAMILY INT);
CREATE TABLE tbl_MOTHER (NUM INT, MOTHER INT);
CREATE TABLE tbl_FATHER (NUM INT, FATHER INT);
CREATE TABLE tbl_TUVZ (NUM INT, TUVZ INT, idVid INT);
CREATE TABLE tbl_DIA (NUM INT, DIA INT, idSubDIA INT);

-- Saved queries.
CREATE TABLE search_Query (Id INTEGER PRIMARY KEY AUTOINCREMENT, QueryName TEXT);
CREATE TABLE search_Query_Items (QueryId INT, Item0 TEXT, Item1 TEXT, Item2 TEXT, Item3 TEXT, Item4 TEXT,
  Item5 TEXT, Item6 TEXT, Item7 TEXT, Item8 TEXT);

INSERT INTO tblOD1 VALUES
  (1, 'Фамилия', 'Фамилия', 'Т_ТИТУЛ', NULL),
  (2, 'Имя', 'Имя', 'Т_ТИТУЛ', NULL),
  (3, 'Отчество', 'Отчество', 'Т_ТИТУЛ', NULL),
  (4, 'Дата_рожд', 'Дата рождения', 'Т_ТИТУЛ', NULL),
  (5, 'Обл_прож', 'Область проживания', 'Т_ТИТУЛ', 'Soato'),
  (6, 'Рн_прож', 'Район проживания', 'Т_ТИТУЛ', 'Soato'),
  (7, 'УЗ_Тип', 'Тип УЗ', 'Т_ТИТУЛ', 'S_Tip1'),
  (8, 'УЗ_Обл', 'Область УЗ', 'Т_ТИТУЛ', 'Soato'),
  (9, 'УЗ_Рн', 'Район УЗ', 'Т_ТИТУЛ', 'Soato'),
  (10, 'Год_ш', 'Год участия в мероприятии (УЗ)', 'Т_ТИТУЛ', NULL),
  (11, 'Уровень_ш', 'Уровень мероприятия (УЗ)', 'Т_ТИТУЛ', 'S_Uroven'),
  (12, 'Вид_ш', 'Вид мероприятия (УЗ)', 'Т_ТИТУЛ', 'S_Vid'),
  (13, 'Специализация_ш', 'Предмет мероприятия (УЗ)', 'Т_ТИТУЛ', 'S_Predm'),
  (14, 'Награды_ш', 'Награды мероприятия (УЗ)', 'Т_ТИТУЛ', 'S_Nagrada'),
  (15, 'Поощрения_ш', 'Поощрение спецфонда (УЗ)', 'Т_ТИТУЛ', 'S_Priz'),
  (16, 'Номер', 'Номер протокола (УЗ)', 'Т_ТИТУЛ', 'S_Protokol'),
  (17, 'Дата_п', 'Дата протокола (УЗ)', 'Т_ТИТУЛ', 'S_Protokol'),
  (18, 'Год_ок_ш', 'Год окончания УЗ', 'Т_ТИТУЛ', NULL),
  (19, 'Спец_обуч_ш', 'Специальность обучения (УЗ)', 'Т_ТИТУЛ', 'S_SPEC_UZ'),
  (20, 'Основ', 'Основания вкл в БД', 'Т_ТИТУЛ', 'S_OSNOV'),
  (21, 'Основ1', 'Основания искл из БД', 'Т_ТИТУЛ', 'S_OSNOV1');
INSERT INTO tblOD2 VALUES
  (1, 'ВУЗ_Тип', 'Тип УВО', 'Т_ТИТУЛ', 'S_Tip2'),
  (2, 'ВУЗ_Наимен', 'Наименование УВО', 'Т_ТИТУЛ', 'S_VUZ'),
  (3, 'ВУЗ_Обл', 'Область УВО', 'Т_ТИТУЛ', 'Soato'),
  (4, 'ВУЗ_Рн', 'Район УВО', 'Т_ТИТУЛ', 'Soato'),
  (5, 'Год_в', 'Год участия в мероприятии (УВО)', 'Т_ТИТУЛ', NULL),
  (6, 'Уровень', 'Уровень мероприятия (УВО)', 'Т_ТИТУЛ', 'S_Uroven'),
  (7, 'Вид', 'Вид мероприятия (УВО)', 'Т_ТИТУЛ', 'S_Vid'),
  (8, 'Специализация', 'Профиль мероприятия (УВО)', 'Т_ТИТУЛ', 'S_Profil'),
  (9, 'Награды', 'Награды мероприятия (УВО)', 'Т_ТИТУЛ', 'S_Nagrada'),
  (10, 'Поощрения', 'Поощрение спецфонда (УВО)', 'Т_ТИТУЛ', 'S_Priz'),
  (11, 'Заслуги1', 'Основания для поощрения (УВО)', 'Т_ТИТУЛ', 'S_Zaslugi'),
  (12, 'Номер_в', 'Номер протокола (УВО)', 'Т_ТИТУЛ', 'S_Protokol'),
  (13, 'Дата_в', 'Дата протокола (УВО)', 'Т_ТИТУЛ', 'S_Protokol'),
  (14, 'Год_пост', 'Год поступления УВО', 'Т_ТИТУЛ', NULL),
  (15, 'Год_ок_в', 'Год окончания УВО', 'Т_ТИТУЛ', NULL),
  (16, 'Квалиф', 'Квалификация (УВО)', 'Т_ТИТУЛ', 'S_SPEC_VUZ'),
  (17, 'Год_ок_а', 'Год окончания аспирантуры', 'Т_ТИТУЛ', NULL);
INSERT INTO tbl103 VALUES
  (1, 'Наименов', 'Наименование организации', 'Т_РАБОТА', NULL),
  (2, 'Должность', 'Должность', 'Т_РАБОТА', NULL),
  (3, 'Р_Обл', 'Область работы', 'Т_РАБОТА', 'Soato'),
  (4, 'Р_Рн', 'Район работы', 'Т_РАБОТА', 'Soato'),
  (5, 'Тип', 'Тип организации', 'Т_РАБОТА', 'S_TIP'),
  (6, 'Отрасль', 'Отрасль', 'Т_РАБОТА', 'S_OKOGU');
