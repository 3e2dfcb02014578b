-- The ERP's tables, as far as the program's queries name them, for the SQL Server stand-in.
-- Amounts are NOT NULL DEFAULT 0.

CREATE TABLE TABSU (
    KOSU        varchar(3) PRIMARY KEY,
    NOKOSU      varchar(40) NOT NULL
);

CREATE TABLE TABFU (
    KOFU        varchar(3) PRIMARY KEY,
    NOKOFU      varchar(40) NOT NULL,
    PWFU        varchar(30) NOT NULL
);

CREATE TABLE MAEUS (
    KOUS        varchar(3) NOT NULL,
    KOOP        varchar(10) NOT NULL
);

CREATE TABLE MAEEN (
    KOEN        varchar(13) NOT NULL,
    SUEN        varchar(10) NOT NULL DEFAULT '',
    NOKOEN      varchar(50),
    TIPOSUC     varchar(1)
);

CREATE TABLE MAEEDO (
    IDMAEEDO    integer PRIMARY KEY,
    EMPRESA     varchar(2) NOT NULL DEFAULT '01',
    TIDO        varchar(3) NOT NULL,
    NUDO        varchar(10) NOT NULL,
    ENDO        varchar(13),
    SUENDO      varchar(10) NOT NULL DEFAULT '',
    SUDO        varchar(3),
    FEEMDO      timestamp,
    FEULVEDO    timestamp,
    FEER        timestamp,
    KOFUDO      varchar(3),
    ESDO        varchar(1),
    ESPGDO      varchar(1),
    NUDONODEFI  integer NOT NULL DEFAULT 0,
    TIDOELEC    integer NOT NULL DEFAULT 1,
    VANEDO      numeric(18,3) NOT NULL DEFAULT 0,
    VABRDO      numeric(18,3) NOT NULL DEFAULT 0,
    VAABDO      numeric(18,3) NOT NULL DEFAULT 0
);

CREATE TABLE FMAEDTE (
    IDMAEEDO    integer NOT NULL
);

-- Payments received (MAEDPCE) and their assignments to documents or payments (MAEDPCD).
CREATE TABLE MAEDPCE (
    IDMAEDPCE   integer PRIMARY KEY,
    EMPRESA     varchar(2) NOT NULL DEFAULT '01',
    TIDP        varchar(4) NOT NULL,
    NUDP        varchar(10) NOT NULL,
    ENDP        varchar(13),
    EMDP        varchar(30),
    SUEMDP      varchar(3),
    CUDP        varchar(30),
    NUCUDP      varchar(30),
    FEEMDP      timestamp,
    FEVEDP      timestamp,
    MODP        varchar(2),
    TIMODP      varchar(10) NOT NULL DEFAULT 'N',
    TAMODP      numeric(18,6) NOT NULL DEFAULT 0,
    VADP        numeric(18,2) NOT NULL DEFAULT 0,
    VAABDP      numeric(18,2) NOT NULL DEFAULT 0,
    VAASDP      numeric(18,2) NOT NULL DEFAULT 0,
    VAVUDP      numeric(18,2) NOT NULL DEFAULT 0,
    ESASDP      varchar(1),
    ESPGDP      varchar(1),
    SUREDP      varchar(3),
    CJREDP      varchar(3),
    KOFUDP      varchar(3),
    KOTNDP      varchar(1),
    SUTNDP      varchar(3),
    NUTRANSMI   varchar(6),
    NUCOCO      varchar(6),
    KOTU        varchar(1) NOT NULL DEFAULT '1',
    REFANTI     varchar(13),
    DOCUENANTI  varchar(18),
    IMDP        varchar(2),
    NULICO      varchar(4),
    PERIODO     varchar(6),
    TUVOPROTES  boolean NOT NULL DEFAULT false,
    FECHAPROTE  timestamp,
    RESUMEN     varchar(17),
    KOENDOSO    varchar(3),
    NOENDOSO    varchar(15),
    NUVISA      varchar(13),
    KOVISADOR   varchar(10),
    ARCHIRSD    varchar(10),
    IDRSD       integer,
    HORAGRAB    integer NOT NULL DEFAULT 0,
    LAHORA      timestamp,
    CUOTAS      integer NOT NULL DEFAULT 0,
    REFERENCIA  numeric(20,0) NOT NULL DEFAULT 0,
    VADONDP     numeric(18,2) NOT NULL DEFAULT 0,
    IDMAEDPTB   integer,
    LEY20956    numeric(18,2) NOT NULL DEFAULT 0
);

CREATE TABLE MAEDPCD (
    IDMAEDPCE   integer NOT NULL,
    VAASDP      numeric(18,2) NOT NULL DEFAULT 0,
    FEASDP      timestamp,
    TIDOPA      varchar(3),
    IDRST       integer,
    ARCHIRST    varchar(10)
);
