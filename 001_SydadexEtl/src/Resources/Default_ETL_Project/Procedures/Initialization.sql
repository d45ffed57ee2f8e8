-- Runs first: creates the schema of the project's log tables.
CREATE SCHEMA audit
