-- PostgreSQL schema of the host tables that the library's mapping names, for the SQL Server
-- stand-in (database "Detail"). Types follow the mapping's DbType; IDENTITY ids are serial.
CREATE SCHEMA IF NOT EXISTS dbo;

CREATE TABLE dbo."Version" (
    "nom" varchar(40) PRIMARY KEY,
    "version" text NOT NULL
);

CREATE TABLE dbo."FournMag" (
    "id" serial PRIMARY KEY,
    "type" integer NOT NULL,
    "raison_sociale" varchar(50)
);

CREATE TABLE dbo."Caisse" (
    "id" serial PRIMARY KEY,
    "idMag" integer NOT NULL,
    "date" timestamp NOT NULL,
    "closed" boolean NOT NULL,
    "closedTime" timestamp,
    "commentaire" varchar(250),
    "fondCaisse" numeric(19,2) NOT NULL,
    "empreinte" varchar(256) NOT NULL,
    "remiseEspecesBanque" numeric(19,2) NOT NULL
);

CREATE TABLE dbo."Article" (
    "id" bigint PRIMARY KEY,
    "codeB_EAN" varchar(20)
);

CREATE TABLE dbo."StockMag" (
    "idMag" integer NOT NULL,
    "idArt" bigint NOT NULL,
    "quantite" numeric(9,2) NOT NULL,
    PRIMARY KEY ("idMag", "idArt")
);

CREATE TABLE dbo."Model" (
    "id" serial PRIMARY KEY
);

CREATE TABLE dbo."Critere" (
    "id" serial PRIMARY KEY,
    "nom" varchar(30) NOT NULL
);

CREATE TABLE dbo."Mod_Crit" (
    "id" serial PRIMARY KEY,
    "idMod" integer NOT NULL,
    "idCrit" integer NOT NULL
);

CREATE TABLE dbo."CaisseListeArt" (
    "idCaisse" integer NOT NULL,
    "idTicket" integer NOT NULL,
    "empreinte" varchar(256),
    "idArt" bigint NOT NULL,
    "heure" timestamp NOT NULL,
    "PV" numeric(19,2) NOT NULL,
    "remise" numeric(19,2),
    "Model" varchar(50),
    "sCat" varchar(50),
    "Cat" varchar(50),
    "Fourn" varchar(32),
    "Coul" varchar(255),
    "Taille" varchar(10),
    "Long" varchar(10),
    "qteStock" numeric(9,2),
    "optionTicket" integer,
    "idAncienArticle" bigint,
    "nom" varchar(20) NOT NULL,
    "prenom" varchar(20),
    "idTicketLigne" bigint NOT NULL,
    "motifRemise" varchar(30),
    "idMod" integer,
    "quantite" numeric(9,2) NOT NULL,
    "TVA" numeric(5,2) NOT NULL,
    "idVendeur" integer NOT NULL,
    "idFidel" integer,
    "pAchat" numeric(19,2) NOT NULL,
    "idTypeRemise" smallint,
    "idMagStock" integer,
    "ModCrit" varchar(255),
    "obs" varchar(255),
    "detaxeInfo" varchar(255),
    "idPreviousTicket" integer,
    "typesReglements" varchar(8000)
);

-- A model's criterion names joined with ';', in the order they were linked; NULL for NULL.
CREATE FUNCTION dbo."GetModCritNoms"(idMod integer) RETURNS text AS $$
    SELECT string_agg(c."nom", ';' ORDER BY mc."id")
    FROM dbo."Mod_Crit" mc JOIN dbo."Critere" c ON c."id" = mc."idCrit"
    WHERE mc."idMod" = $1
$$ LANGUAGE sql STABLE;
