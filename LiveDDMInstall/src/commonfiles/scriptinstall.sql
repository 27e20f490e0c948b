if not exists (select * from features where featurename = 'LiveChartTools') insert into features (featurename, isavailable) values ('LiveChartTools', 0);
if not exists (select * from features where featurename = 'Professional') insert into features (featurename, isavailable) values ('Professional', 0);
if not exists (select * from officeinformation) insert into officeinformation (updatespath, newestliveddmversion) values ('', '');
