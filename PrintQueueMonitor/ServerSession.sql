-- The runs that ServerSession logs (PostgreSQL): one row a run, its end and exit code set when it ends.
CREATE TABLE IF NOT EXISTS sensor_runs (
    id serial PRIMARY KEY,
    program varchar(100) NOT NULL,
    machine varchar(100) NOT NULL,
    started timestamp NOT NULL,
    ended timestamp,
    exit_code integer
);
