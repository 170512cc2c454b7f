-- The sample cohort template Setup\LTAS_Study_Data.MDF, installed as "Sample Cohort.ltas": the
-- study schema with what File > New writes into a new project (miFile_New_Click): the import
-- options of ImportOptions.SystemDefaults and empty stratify options, neither completed. A new
-- study gets no analysis reports. The build runs this script through sqlite3 from src/.
.read Setup/Study.sql

INSERT INTO [Option] VALUES ('Import Options', 'Import', '<?xml version="1.0" encoding="utf-16"?>
<ImportOptions xmlns:xsd="http://www.w3.org/2001/XMLSchema" xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
  <Globals />
  <GlobalLabels />
  <Completed>false</Completed>
  <FileFormat>Fixed</FileFormat>
  <StudyBeginDate>1900-01-01T00:00:00</StudyBeginDate>
  <StudyEndDate>1999-12-31T00:00:00</StudyEndDate>
  <RateSet>LTAS_Us92ur</RateSet>
  <PersonColumns>
    <ImportColumn>
      <Name>ID</Name>
      <Type>INT</Type>
      <Label>ID</Label>
      <Number>1</Number>
      <Width>9</Width>
      <Position>1</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>Name</Name>
      <Type>INT</Type>
      <Label>Name</Label>
      <Number>2</Number>
      <Width>20</Width>
      <Position>11</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>GenderCode</Name>
      <Type>INT</Type>
      <Label>Gender</Label>
      <Number>3</Number>
      <Width>1</Width>
      <Position>32</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>RaceCode</Name>
      <Type>INT</Type>
      <Label>Race</Label>
      <Number>4</Number>
      <Width>1</Width>
      <Position>34</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>DeceasedFlag</Name>
      <Type>INT</Type>
      <Label>Vital:Status</Label>
      <Number>5</Number>
      <Width>1</Width>
      <Position>36</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>BirthDate</Name>
      <Type>INT</Type>
      <Label>Date:of Birth</Label>
      <Number>6</Number>
      <Width>10</Width>
      <Position>38</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>RiskBeginDate</Name>
      <Type>INT</Type>
      <Label>Risk:Begin Date</Label>
      <Number>7</Number>
      <Width>10</Width>
      <Position>49</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>LastObservationDate</Name>
      <Type>INT</Type>
      <Label>Date Last:Observed</Label>
      <Number>8</Number>
      <Width>10</Width>
      <Position>60</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
  </PersonColumns>
  <PersonFile />
  <IncludeName>true</IncludeName>
  <IncludeRiskBegin>true</IncludeRiskBegin>
  <Genders>
    <string>Male</string>
    <string>Female</string>
  </Genders>
  <GenderMappings>
    <string>M</string>
    <string>F</string>
  </GenderMappings>
  <GenderSelects>
    <boolean>true</boolean>
    <boolean>true</boolean>
  </GenderSelects>
  <Races>
    <string>White</string>
    <string>All Other Races</string>
  </Races>
  <RaceMappings>
    <string>W</string>
    <string>N</string>
  </RaceMappings>
  <RaceSelects>
    <boolean>true</boolean>
    <boolean>true</boolean>
  </RaceSelects>
  <VitalStatus>
    <string>alive</string>
    <string>deceased</string>
  </VitalStatus>
  <VitalStatusMappings>
    <string>A</string>
    <string>D</string>
  </VitalStatusMappings>
  <OutcomeColumns>
    <ImportColumn>
      <Name>PersonID</Name>
      <Type>INT</Type>
      <Label>Person ID</Label>
      <Number>1</Number>
      <Width>9</Width>
      <Position>1</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>OccurrenceDate</Name>
      <Type>INT</Type>
      <Label>Occurrence:Date</Label>
      <Number>2</Number>
      <Width>10</Width>
      <Position>11</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>DiseaseCode</Name>
      <Type>INT</Type>
      <Label>Disease:Code</Label>
      <Number>3</Number>
      <Width>5</Width>
      <Position>22</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>TerminalFlag</Name>
      <Type>INT</Type>
      <Label>Terminal</Label>
      <Number>4</Number>
      <Width>1</Width>
      <Position>28</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>UnderlyingFlag</Name>
      <Type>INT</Type>
      <Label>Underlying</Label>
      <Number>5</Number>
      <Width>1</Width>
      <Position>30</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
  </OutcomeColumns>
  <OutcomeFile />
  <IncludeTerminal>true</IncludeTerminal>
  <IncludeUnderlying>true</IncludeUnderlying>
  <ICDRevFromFile>false</ICDRevFromFile>
  <ICDRevAtTOD>true</ICDRevAtTOD>
  <ICDRevUsingGlobal>false</ICDRevUsingGlobal>
  <ICDRevGlobalRev>0</ICDRevGlobalRev>
  <HistoryColumns>
    <ImportColumn>
      <Name>PersonID</Name>
      <Type>INT</Type>
      <Label>Person ID</Label>
      <Number>1</Number>
      <Width>9</Width>
      <Position>1</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>BeginDate</Name>
      <Type>INT</Type>
      <Label>Begin:Date</Label>
      <Number>2</Number>
      <Width>10</Width>
      <Position>11</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
    <ImportColumn>
      <Name>EndDate</Name>
      <Type>INT</Type>
      <Label>End:Date</Label>
      <Number>3</Number>
      <Width>10</Width>
      <Position>22</Position>
      <Stratify>false</Stratify>
    </ImportColumn>
  </HistoryColumns>
  <HistoryFile />
  <Agents />
  <EndRiskAtDLO>false</EndRiskAtDLO>
  <BeginRiskUsingGlobal>false</BeginRiskUsingGlobal>
  <BeginRiskGlobalDate>0001-01-01T00:00:00</BeginRiskGlobalDate>
  <BeginRiskAtFirstExposed>false</BeginRiskAtFirstExposed>
  <BeginRiskAtStudyBegin>false</BeginRiskAtStudyBegin>
  <BeginRiskFromPersonFile>false</BeginRiskFromPersonFile>
</ImportOptions>', datetime('now'));

INSERT INTO [Option] VALUES ('Stratify Options', 'Stratify', '<?xml version="1.0" encoding="utf-16"?>
<StratifyOptions xmlns:xsd="http://www.w3.org/2001/XMLSchema" xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
  <SeparateLag>false</SeparateLag>
  <Completed>false</Completed>
  <Numerator>0</Numerator>
  <Denominator>0</Denominator>
  <Rejects>0</Rejects>
  <Agents />
  <LagTimeUnits />
  <LagTimeValues />
  <StatusLagTimeUnits>Years</StatusLagTimeUnits>
  <StatusLagTimeValue>0</StatusLagTimeValue>
  <FixedStratifiers />
  <TemporalStratifiers />
  <TemporalCategoryLabels />
  <TemporalCategoryUnits />
  <TemporalCategoryValues />
</StratifyOptions>', datetime('now'));
