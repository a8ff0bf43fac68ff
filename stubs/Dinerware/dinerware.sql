-- Stand-in for the Dinerware POS's SQL Server database: the four tables that the configuration
-- program's pick-lists read (008 frmMain.Startup.vb), as a SQLite script for the SQLite ODBC driver
-- registered under the driver name "SQL Server". Build the file: sqlite3 dinerware.db < dinerware.sql
create table employees (i_employee_id int, s_name varchar(50));
insert into employees values (1, 'Manager');
insert into employees values (7, 'Internet Orders');
create table menuitem (i_menu_item_id int, s_long_name varchar(50));
insert into menuitem values (101, 'Cheeseburger');
insert into menuitem values (900, 'Online Order Message');
create table tendertypes (i_tender_type_id int, s_tender_type_name varchar(50));
insert into tendertypes values (1, 'Cash');
insert into tendertypes values (12, 'Online Payment');
create table screencategory (i_screen_category_id int, s_button_name varchar(50), b_active bit);
insert into screencategory values (3, 'Burgers', 1);
insert into screencategory values (5, 'Specials', 0);
