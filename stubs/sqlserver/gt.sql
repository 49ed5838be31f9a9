-- Part of the SQL Server stand-in (see Program.vb): a new GT company database in SQLite, with the
-- GT tables and columns that the program and its libraries read, and the rows a new database holds.
-- Amounts are float, so that SQLite divides them as SQL Server divides money.
CREATE TABLE pd_Podmiot (pd_Id int PRIMARY KEY, pd_Nazwa varchar(255), pd_NIP varchar(20));
CREATE TABLE sys_Wersja (wer_Wersja int);
CREATE TABLE pd_Uzytkownik (uz_Id int PRIMARY KEY, uz_Nazwisko varchar(51), uz_Imie varchar(20), uz_Identyfikator varchar(20), uz_Haslo varchar(50), uz_MagId int, uz_KasaId int);
CREATE TABLE ins_ident (ido_nazwa varchar(50) PRIMARY KEY, ido_wartosc int);
CREATE TABLE kh_parametrG (khp_Id int PRIMARY KEY, khp_Nazwa1 varchar(20), khp_Nazwa2 varchar(20), khp_Nazwa3 varchar(20), khp_Nazwa4 varchar(20), khp_Nazwa5 varchar(20), khp_Nazwa6 varchar(20), khp_Nazwa7 varchar(20), khp_Nazwa8 varchar(20));
CREATE TABLE tw_parametr (twp_Id int PRIMARY KEY, twp_Nazwa1 varchar(20), twp_Nazwa2 varchar(20), twp_Nazwa3 varchar(20), twp_Nazwa4 varchar(20), twp_Nazwa5 varchar(20), twp_Nazwa6 varchar(20), twp_Nazwa7 varchar(20), twp_Nazwa8 varchar(20));
CREATE TABLE pw_Pole (pwp_Id int PRIMARY KEY, pwp_TypObiektu int, pwp_Pole varchar(20), pwp_Typ int, pwp_Format int, pwp_Nazwa varchar(50), pwp_RodzajSlownika int, pwp_Wymagane int, pwp_IdSlownika int, pwp_Select varchar(2000), pwp_SortSelect int, pwp_Domyslna int);
CREATE TABLE pw_Dane (pwd_Id INTEGER PRIMARY KEY AUTOINCREMENT, pwd_TypObiektu int, pwd_IdObiektu int,
  pwd_Tekst01 varchar(255), pwd_Tekst02 varchar(255), pwd_Tekst03 varchar(255), pwd_Tekst04 varchar(255),
  pwd_Liczba01 int, pwd_Liczba02 int, pwd_Liczba03 int, pwd_Liczba04 int);
CREATE TABLE pw_RelacjaDokDef (pwr_IdPwp int, pwr_IdDokDef int, pwr_Dostepne int);
CREATE TABLE fl__Flagi (flg_Id int PRIMARY KEY, flg_IdGrupy int, flg_Text varchar(50));
CREATE TABLE fl_Wartosc (flw_Id INTEGER PRIMARY KEY AUTOINCREMENT, flw_IdGrupyFlag int, flw_IdFlagi int, flw_IdObiektu int);
CREATE TABLE sl_Kategoria (kat_Id int PRIMARY KEY, kat_Nazwa varchar(50));
CREATE TABLE sl__Slownik (sl_Id int PRIMARY KEY, sl_Nazwa varchar(50), sl_Opis varchar(255), sl_Programy int);
CREATE TABLE sl_Wlasny (sw_Id int PRIMARY KEY, sw_SlownikId int, sw_Nazwa varchar(50));
CREATE TABLE sl_Magazyn (mag_Id int PRIMARY KEY, mag_Symbol varchar(3), mag_Nazwa varchar(50));
CREATE TABLE adr_Historia (adrh_Id int PRIMARY KEY, adrh_Nazwa varchar(255), adrh_Adres varchar(255), adrh_Kod varchar(10), adrh_Miejscowosc varchar(50));
CREATE TABLE kh__Kontrahent (kh_Id int PRIMARY KEY, kh_EMail varchar(255), kh_Pole1 varchar(50), kh_Pole2 varchar(50), kh_Pole3 varchar(50), kh_Pole4 varchar(50), kh_Pole5 varchar(50), kh_Pole6 varchar(50), kh_Pole7 varchar(50), kh_Pole8 varchar(50));
CREATE TABLE tw__Towar (tw_Id int PRIMARY KEY, tw_Symbol varchar(20), tw_DostSymbol varchar(20), tw_PodstKodKresk varchar(20), tw_Nazwa varchar(50), tw_Pole1 varchar(50), tw_Pole2 varchar(50), tw_Pole3 varchar(50), tw_Pole4 varchar(50), tw_Pole5 varchar(50), tw_Pole6 varchar(50), tw_Pole7 varchar(50), tw_Pole8 varchar(50));
CREATE TABLE dok__Dokument (dok_Id int PRIMARY KEY, dok_Typ int, dok_Nr int, dok_NrPelny varchar(30), dok_NrPelnyOryg varchar(30), dok_DoDokId int, dok_DoDokNrPelny varchar(30),
  dok_DataWyst datetime, dok_TerminRealizacji datetime, dok_CenyTyp int, dok_WartNetto float, dok_WartBrutto float, dok_Waluta varchar(3), dok_WalutaKurs float,
  dok_Status int, dok_StatusEx int, dok_PlatnikId int, dok_PlatnikAdreshId int, dok_OdbiorcaAdreshId int, dok_AdresDostawyAdreshId int, dok_MagId int, dok_KatId int,
  dok_KwKarta float, dok_KwKredyt float);
CREATE TABLE dok_Pozycja (ob_Id int PRIMARY KEY, ob_DoId int, ob_Znak int, ob_TowId int, ob_TowRodzaj int, ob_Rabat float, ob_Ilosc float, ob_Jm varchar(10), ob_VatProc float,
  ob_CenaNetto float, ob_CenaBrutto float, ob_CenaMag float, ob_CenaWaluta float, ob_WartMag float, ob_DokHanId int, ob_DokMagId int, ob_Opis varchar(255), ob_DokHanLp int);

INSERT INTO pd_Podmiot VALUES (1, 'Firma Przykładowa Sp. z o.o.', '123-456-32-18');
INSERT INTO sys_Wersja VALUES (5800);
INSERT INTO pd_Uzytkownik VALUES (1, 'Szef', '', 'Szef', '', 1, NULL);
INSERT INTO ins_ident VALUES ('pw_Pole', 100);
INSERT INTO ins_ident VALUES ('sl__Slownik', 100);
INSERT INTO ins_ident VALUES ('sl_Wlasny', 100);
INSERT INTO kh_parametrG (khp_Id) VALUES (1);
INSERT INTO tw_parametr (twp_Id) VALUES (1);
INSERT INTO sl_Magazyn VALUES (1, 'MAG', 'Magazyn główny');
INSERT INTO fl__Flagi VALUES (1, 8, 'Do wyjaśnienia');
INSERT INTO fl__Flagi VALUES (2, 8, 'Gotowe do wysyłki');
INSERT INTO fl__Flagi VALUES (3, 8, 'Wstrzymane');
INSERT INTO fl__Flagi VALUES (4, 3, 'Stały klient');
INSERT INTO sl_Kategoria VALUES (1, 'Sprzedaż detaliczna');
INSERT INTO sl_Kategoria VALUES (2, 'Sprzedaż hurtowa');
