create table vahy (ID integer primary key, Popis varchar(50), ComPort integer, Zobrazovani integer);
create table vazeni (id integer primary key autoincrement, dt datetime, tv varchar(1), vh varchar(50), vsum double);
