-- The sample database: the build turns this script into Databases/Samples.MDB (SQLite), and
-- .ci/run loads it into PostgreSQL, schema dbo, for the SQL Server path.
CREATE TABLE "Cities" ("CityID" INTEGER PRIMARY KEY, "CityName" VARCHAR(50));
CREATE TABLE "Customers" ("CustomerID" INTEGER PRIMARY KEY, "Name" VARCHAR(50), "Joined" DATE, "Active" BOOLEAN, "CityID" INTEGER, "Picture" VARCHAR(255));
INSERT INTO "Cities" VALUES (1, 'Springfield'), (2, 'Shelbyville'), (3, 'Ogdenville');
INSERT INTO "Customers" VALUES
 (1, 'Alice Adams', '2024-01-05', TRUE, 1, NULL), (2, 'Bob Brown', '2024-02-11', FALSE, 2, NULL),
 (3, 'Carol Clark', '2024-03-17', TRUE, 3, NULL), (4, 'Dan Davis', '2024-04-23', TRUE, 1, NULL),
 (5, 'Eve Evans', '2024-05-29', FALSE, 2, NULL), (6, 'Frank Ford', '2024-06-04', TRUE, 3, NULL),
 (7, 'Grace Green', '2024-07-10', TRUE, 1, NULL), (8, 'Hank Hill', '2024-08-16', FALSE, 2, NULL),
 (9, 'Ivy Irwin', '2024-09-22', TRUE, 3, NULL), (10, 'Jack Jones', '2024-10-28', TRUE, 1, NULL),
 (11, 'Kate King', '2024-11-03', FALSE, 2, NULL), (12, 'Leo Lane', '2024-12-09', TRUE, 3, NULL);
