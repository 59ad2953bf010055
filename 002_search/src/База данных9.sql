-- Schema of "База данных9": the product table that FormSearch lists and FormAddNew inserts into.
CREATE TABLE `таблица товара` (
    `Найменування товару` TEXT
);
