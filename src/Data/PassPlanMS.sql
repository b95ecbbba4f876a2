-- The passage-plan database in its plainest form: the build runs this through sqlite3 to make
-- Data/PassPlanMS#1.sdf beside the program. The SQL Server Compact stand-in (stubs/SqlServerCe) opens it.
-- IDs are uniqueidentifiers kept as lowercase text; COLLATE NOCASE compares IDs, types and names
-- without regard to case, as SQL Server Compact does. Positions are 100 x degrees.minutes.

CREATE TABLE tbl_VOYAGES (
    ID uniqueidentifier COLLATE NOCASE PRIMARY KEY,
    Direction nvarchar(10),
    VesselName nvarchar(100),
    VoyageNumber nvarchar(32),
    VesselDraught nvarchar(20),
    VoyageStartDate datetime,
    VoyageEndDate datetime);

CREATE TABLE tbl_LEGS (
    ID uniqueidentifier COLLATE NOCASE PRIMARY KEY,
    VoyageID uniqueidentifier COLLATE NOCASE NOT NULL,
    Number int NOT NULL,
    Area nvarchar(50),
    Description nvarchar(255),
    Distance nvarchar(20),
    Draught nvarchar(20),
    SectorNr nvarchar(20),
    SectorDescr nvarchar(255),
    PrimaryFixing nvarchar(255),
    CrossChecking nvarchar(255),
    FixFrequency nvarchar(255),
    BridgeManning nvarchar(255),
    MaxSpeed nvarchar(255),
    EngineCondition nvarchar(255),
    ParallelIndexing ntext,
    Positioning ntext,
    Traffic ntext,
    Reporting ntext,
    TheCurrent ntext,
    Security ntext,
    Contingencies ntext,
    Other ntext);

CREATE TABLE tbl_POI (
    ID uniqueidentifier COLLATE NOCASE PRIMARY KEY DEFAULT (lower(hex(randomblob(4)) || '-' || hex(randomblob(2)) || '-4' ||
        substr(hex(randomblob(2)), 2) || '-' || substr('89ab', abs(random()) % 4 + 1, 1) || substr(hex(randomblob(2)), 2) || '-' ||
        hex(randomblob(6)))),
    LegID uniqueidentifier COLLATE NOCASE NOT NULL,
    Type nvarchar(20) COLLATE NOCASE,
    Name nvarchar(50) COLLATE NOCASE,
    Latitude float,
    Longitude float,
    Depth float,
    Racon nvarchar(50),
    Light nvarchar(50),
    Range float,
    Orientation real);

-- The reference voyages
INSERT INTO tbl_VOYAGES VALUES ('4c4f3dae-3d47-4cae-9a85-fdce0797cc36', 'East', 'Reference', 'REF-E', '12.0', '2008-01-15 00:00:00', '2008-01-17 00:00:00');
INSERT INTO tbl_VOYAGES VALUES ('57b9dd38-59aa-4e7d-969e-26d229eb858f', 'West', 'Reference', 'REF-W', '12.0', '2008-01-15 00:00:00', '2008-01-17 00:00:00');

-- East-bound legs
INSERT INTO tbl_LEGS VALUES ('04d78f72-bf90-4dc4-9d4d-d649516c292d', '4c4f3dae-3d47-4cae-9a85-fdce0797cc36', 1, 'Malacca Strait',
    'One Fathom Bank to Port Dickson', '52.0', '12.0', '1', 'One Fathom Bank TSS', 'Radar ranges and bearings', 'GPS', 'Every 15 min',
    'Master, OOW and lookout', '14 kn', 'Manoeuvring standby',
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Parallel index on One Fathom Bank Lighthouse, 2.0 nm to port.\par}',
    NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Heavy crossing traffic off Port Klang.\par}',
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Report to Klang VTS on entering the sector.\par}',
    NULL, NULL, NULL, NULL);
INSERT INTO tbl_LEGS VALUES ('0cb7ef87-9e2f-4c8f-9fe2-77113244ca40', '4c4f3dae-3d47-4cae-9a85-fdce0797cc36', 2, 'Malacca Strait',
    'Port Dickson to Tanjung Piai', '140.0', '12.0', '2', 'Malacca Strait south', 'Radar ranges', 'GPS', 'Every 20 min',
    'Master, OOW and lookout', '14 kn', 'Manoeuvring standby', NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Radar fixes on the Malaysian coast.\par}',
    NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Tidal stream up to 2 kn along the lane.\par}',
    NULL, NULL, NULL);
INSERT INTO tbl_LEGS VALUES ('b0f13da8-8db1-441b-a3ee-dc246c8befb1', '4c4f3dae-3d47-4cae-9a85-fdce0797cc36', 3, 'Singapore Strait',
    'Singapore Strait west entrance to Singapore', '45.0', '12.0', '3', 'Singapore Strait TSS', 'Radar ranges and bearings', 'Visual bearings',
    'Every 6 min', 'Master, OOW, helmsman and lookout', '12 kn', 'Manoeuvring standby',
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Parallel index on Raffles Lighthouse, 1.2 nm to port.\par}',
    NULL, NULL, NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Keep a security watch while slow steaming.\par}',
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Anchorage east of the western boarding ground.\par}',
    NULL);
INSERT INTO tbl_LEGS VALUES ('db780ff3-6369-4cab-a6c4-acd638dc9293', '4c4f3dae-3d47-4cae-9a85-fdce0797cc36', 4, 'Singapore Strait',
    'Horsburgh Lighthouse to the South China Sea', '20.0', '12.0', '4', 'Singapore Strait east', 'Radar ranges', 'GPS', 'Every 10 min',
    'Master, OOW and lookout', '14 kn', 'Full away', NULL, NULL, NULL, NULL, NULL, NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 End of the straits passage.\par}');

-- West-bound legs
INSERT INTO tbl_LEGS VALUES ('ea5e9ef0-fec3-420b-831e-cc3dccc236ce', '57b9dd38-59aa-4e7d-969e-26d229eb858f', 1, 'Singapore Strait',
    'South China Sea to Horsburgh Lighthouse', '25.0', '12.0', '1', 'Singapore Strait east', 'Radar ranges', 'GPS', 'Every 10 min',
    'Master, OOW and lookout', '14 kn', 'Manoeuvring standby', NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Converging traffic at the eastern entrance.\par}',
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Report to Singapore VTIS East.\par}',
    NULL, NULL, NULL, NULL);
INSERT INTO tbl_LEGS VALUES ('02d65891-7542-4b91-bedf-c5a5a20636a0', '57b9dd38-59aa-4e7d-969e-26d229eb858f', 2, 'Singapore Strait',
    'Singapore Strait westbound lane', '40.0', '12.0', '2', 'Singapore Strait TSS', 'Radar ranges and bearings', 'Visual bearings',
    'Every 6 min', 'Master, OOW, helmsman and lookout', '12 kn', 'Manoeuvring standby',
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Parallel index on the south coast, 1.5 nm to port.\par}',
    NULL, NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Strong tidal streams off the harbour.\par}',
    NULL, NULL, NULL);
INSERT INTO tbl_LEGS VALUES ('69cfd92f-7bf7-4533-94e1-664321914c87', '57b9dd38-59aa-4e7d-969e-26d229eb858f', 3, 'Singapore Strait',
    'Singapore Strait west entrance to Tanjung Piai', '30.0', '12.0', '3', 'Singapore Strait west', 'Radar ranges', 'GPS', 'Every 10 min',
    'Master, OOW and lookout', '14 kn', 'Manoeuvring standby', NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Fix by radar on Tanjung Piai.\par}',
    NULL, NULL, NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Anchor clear of the shoal patch if the engine fails.\par}',
    NULL);
INSERT INTO tbl_LEGS VALUES ('c7b5959b-e635-4d70-b5a9-cd06acf3d1f6', '57b9dd38-59aa-4e7d-969e-26d229eb858f', 4, 'Malacca Strait',
    'Tanjung Piai to One Fathom Bank', '190.0', '12.0', '4', 'Malacca Strait', 'Radar ranges', 'GPS', 'Every 20 min',
    'Master, OOW and lookout', '14 kn', 'Full away', NULL, NULL, NULL, NULL, NULL,
    '{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}{\stylesheet{\s0\f0\fs20 Normal;}{\*\cs10\additive Default Paragraph Font;}}\pard\plain\s0\f0\fs20 Keep a security watch at night.\par}',
    NULL, NULL);

-- Points of interest: Type, Name, Latitude, Longitude, Depth, Racon, Light, Range, Orientation, LegID
INSERT INTO tbl_POI (Type, Name, Latitude, Longitude, Depth, Racon, Light, Range, Orientation, LegID) VALUES
    ('Leg Start', 'Leg 01E', 255.0, 10055.0, NULL, NULL, NULL, NULL, 45, '04d78f72-bf90-4dc4-9d4d-d649516c292d'),
    ('Leg Start', 'Leg 02E', 220.0, 10140.0, NULL, NULL, NULL, NULL, 45, '0cb7ef87-9e2f-4c8f-9fe2-77113244ca40'),
    ('Leg Start', 'Leg 03E', 110.5, 10335.0, NULL, NULL, NULL, NULL, 0, 'b0f13da8-8db1-441b-a3ee-dc246c8befb1'),
    ('Leg Start', 'Leg 04E', 118.0, 10420.0, NULL, NULL, NULL, NULL, 0, 'db780ff3-6369-4cab-a6c4-acd638dc9293'),
    ('Waypoint', 'Waypoint 001E', 240.0, 10115.0, NULL, NULL, NULL, NULL, 0, '04d78f72-bf90-4dc4-9d4d-d649516c292d'),
    ('Waypoint', 'Waypoint 002E', 145.0, 10230.0, NULL, NULL, NULL, NULL, 0, '0cb7ef87-9e2f-4c8f-9fe2-77113244ca40'),
    ('Waypoint', 'Waypoint 003E', 112.5, 10351.0, NULL, NULL, NULL, NULL, 0, 'b0f13da8-8db1-441b-a3ee-dc246c8befb1'),
    ('Nav Aid', 'Raffles Lighthouse', 109.6, 10344.4, NULL, 'None', 'Fl(2) W 10s', 20, 0, 'b0f13da8-8db1-441b-a3ee-dc246c8befb1'),
    ('Wreck/Danger', 'Wreck', 205.0, 10155.0, 14.2, NULL, NULL, NULL, 0, '0cb7ef87-9e2f-4c8f-9fe2-77113244ca40'),
    ('Changed POI', 'Chart Correction - deletion', 113.0, 10345.0, NULL, NULL, NULL, 0.6, 45, 'b0f13da8-8db1-441b-a3ee-dc246c8befb1'),
    ('Leg Start', 'Leg 01W', 120.5, 10428.0, NULL, NULL, NULL, NULL, 0, 'ea5e9ef0-fec3-420b-831e-cc3dccc236ce'),
    ('Leg Start', 'Leg 02W', 115.0, 10405.0, NULL, NULL, NULL, NULL, 0, '02d65891-7542-4b91-bedf-c5a5a20636a0'),
    ('Leg Start', 'Leg 03W', 112.0, 10340.0, NULL, NULL, NULL, NULL, 0, '69cfd92f-7bf7-4533-94e1-664321914c87'),
    ('Leg Start', 'Leg 04W', 115.0, 10320.0, NULL, NULL, NULL, NULL, 45, 'c7b5959b-e635-4d70-b5a9-cd06acf3d1f6'),
    ('Waypoint', 'Waypoint 001W', 114.0, 10358.0, NULL, NULL, NULL, NULL, 0, '02d65891-7542-4b91-bedf-c5a5a20636a0'),
    ('Waypoint', 'Waypoint 002W', 150.0, 10220.0, NULL, NULL, NULL, NULL, 0, 'c7b5959b-e635-4d70-b5a9-cd06acf3d1f6'),
    ('Nav Aid', 'Horsburgh Lighthouse', 119.8, 10424.4, NULL, 'G', 'Fl W 10s', 20, 0, 'ea5e9ef0-fec3-420b-831e-cc3dccc236ce'),
    ('Wreck/Danger', 'Shoal patch', 111.0, 10347.0, 9.8, NULL, NULL, NULL, 0, '69cfd92f-7bf7-4533-94e1-664321914c87'),
    ('Changed POI', 'Chart Correction - insertion', 116.0, 10400.0, NULL, NULL, NULL, 0.6, 45, '02d65891-7542-4b91-bedf-c5a5a20636a0');
