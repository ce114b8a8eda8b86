-- Base schema of a budget database (SQLite). BudgetLoader runs it on a new file, then applies
-- any embedded BudgetDataUpdate_NNN.sql after the stored SchemaVersion.

create table Settings (
    Name text primary key not null,
    Value text
);

create table Accounts (
    AccountId text primary key not null,
    ParentId text,
    Name text,
    AccountNumber text,
    FullName text,
    AccountType integer,
    IsActive boolean,
    ReportingCategory integer,
    BudgetingMethod integer
);

create table Jobs (
    JobId text primary key not null,
    ParentId text,
    Name text,
    FullName text,
    ContractType integer,
    ContractNumber text,
    JobNumber text,
    ContractDescription text,
    InceptionDate datetime,
    TotalFundedAmount double,
    ContractCeiling double,
    IsActive boolean,
    Sequence integer,
    Excluded boolean,
    BillingMethod integer,
    Fee double,
    Price double,
    IsProvisional boolean
);

create table Employees (
    EmployeeId text primary key not null,
    SupervisorId text,
    Name text,
    Title text,
    State text,
    BasePay decimal,
    Hourly integer,
    Provisional boolean,
    PrimaryJob text
);

create table Entries (
    EntryId text primary key not null,
    AccountId text,
    JobId text,
    EmployeeId text,
    Excluded boolean,
    Unit integer,
    Quantity double,
    Rate double,
    Description text
);

create table BaseData (
    DataKey text primary key not null,
    Value double
);

create table Documents (
    DocumentId text primary key not null,
    Text text
);

create table TaxRates (
    TaxRateId text primary key not null,
    AccountId text,
    Authority integer,
    Location text,
    Name text,
    Rate double,
    MaxWage double,
    MinWage double
);

create index EntriesByAccount on Entries (AccountId);
create index EntriesByEmployee on Entries (EmployeeId);
create index EntriesByJob on Entries (JobId);

insert into Settings (Name, Value) values ('SchemaVersion', '0');
