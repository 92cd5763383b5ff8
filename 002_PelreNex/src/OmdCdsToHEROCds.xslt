<?xml version="1.0" encoding="utf-8"?>
<!--
  File›Data Port›Import from the OntarioMD CDS form (Utility.DataPortImport): a CDS patient record as the CdsDataSet that
  the import writes as a new patient. Its demographics (with a LocalGuid identifier and a role, which the import gives
  this site and the chosen provider) and its clinical records: problems, risk factors, allergies, family history,
  immunizations and alerts. The reverse of HEROToOmdCds.xslt; a coded item without its code gets its description as the code.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:cds="cds" xmlns:cdsd="cds_dt"
    exclude-result-prefixes="cds cdsd">
  <xsl:output method="xml" encoding="utf-8" indent="yes" />

  <xsl:template match="/">
    <CdsDataSet>
      <xsl:for-each select="cds:OmdCds/cds:PatientRecord">
        <Patient>
          <xsl:for-each select="cds:Demographics">
            <xsl:call-template name="date"><xsl:with-param name="name" select="'BirthDate'" /><xsl:with-param name="value" select="cds:DateOfBirth" /></xsl:call-template>
            <Email><xsl:value-of select="cds:Email" /></Email>
            <Fhn><xsl:value-of select="cds:EnrollmentStatus = '1'" /></Fhn>
            <Inactive><xsl:value-of select="cds:PersonStatusCode = 'I'" /></Inactive>
            <Notes><xsl:value-of select="cds:NoteAboutPatient" /></Notes>
            <xsl:call-template name="date"><xsl:with-param name="name" select="'RosterDate'" /><xsl:with-param name="value" select="cds:EnrollmentDate" /></xsl:call-template>
            <Sex><xsl:value-of select="cds:Gender[. = 'F' or . = 'M']" /></Sex>
            <PatientID>
              <Identifier><xsl:value-of select="cds:UniqueVendorIdSequence" /></Identifier>
              <PatientAssignor><Universe>GUID</Universe></PatientAssignor>
              <PatientIDType><Code>LocalGuid</Code><CodeTable>PATIENTIDTYPE</CodeTable></PatientIDType>
              <PatientSite><Universe>SITENO</Universe></PatientSite>
            </PatientID>
            <xsl:for-each select="cds:HealthCard">
              <PatientID>
                <Identifier><xsl:value-of select="cdsd:Number" /></Identifier>
                <Version><xsl:value-of select="cdsd:Version" /></Version>
                <xsl:call-template name="date"><xsl:with-param name="name" select="'EndDate'" /><xsl:with-param name="value" select="cdsd:ExpiryDate" /></xsl:call-template>
                <PatientAssignor><NameSpace><xsl:value-of select="substring-after(cdsd:ProvinceCode, '-')" /></NameSpace><Universe>PHN</Universe></PatientAssignor>
                <PatientIDType><Code>HealthNo</Code><CodeTable>PATIENTIDTYPE</CodeTable></PatientIDType>
                <PatientSite><Universe>SITENO</Universe></PatientSite>
                <PatientStatus><Code>Open</Code><CodeTable>ONMOHHCV</CodeTable></PatientStatus>
              </PatientID>
            </xsl:for-each>
            <xsl:for-each select="cds:Names/cdsd:LegalName">
              <Name>
                <FirstName><xsl:value-of select="cdsd:FirstName/cdsd:Part" /></FirstName>
                <LastName><xsl:value-of select="cdsd:LastName/cdsd:Part" /></LastName>
                <MiddleName><xsl:value-of select="cdsd:OtherName/cdsd:Part" /></MiddleName>
                <Title><xsl:value-of select="../cdsd:NamePrefix" /></Title>
                <NameType><Code>Legal</Code><CodeTable>NAMETYPE</CodeTable></NameType>
              </Name>
            </xsl:for-each>
            <xsl:for-each select="cds:Address/cdsd:Structured">
              <Address>
                <Address1><xsl:value-of select="cdsd:Line1" /></Address1>
                <Address2><xsl:value-of select="cdsd:Line2" /></Address2>
                <City><xsl:value-of select="cdsd:City" /></City>
                <Postal><xsl:value-of select="cdsd:PostalZipCode/*" /></Postal>
                <Province><Code><xsl:value-of select="substring-after(cdsd:CountrySubdivisionCode, '-')" /></Code><CodeTable>PROVINCE</CodeTable></Province>
                <xsl:variable name="country" select="substring-before(cdsd:CountrySubdivisionCode, '-')" />
                <Country>
                  <Code>
                    <xsl:choose>
                      <xsl:when test="$country = 'CA'">Canada</xsl:when>
                      <xsl:when test="$country = 'US'">U.S.A.</xsl:when>
                      <xsl:otherwise><xsl:value-of select="$country" /></xsl:otherwise>
                    </xsl:choose>
                  </Code>
                  <CodeTable>COUNTRY</CodeTable>
                </Country>
                <AddressType>
                  <Code><xsl:value-of select="substring('PrimaryMailing', 1 + 7 * (../@addressType != 'R'), 7)" /></Code>
                  <CodeTable>ADDRESSTYPE</CodeTable>
                </AddressType>
              </Address>
            </xsl:for-each>
            <xsl:for-each select="cds:PhoneNumber">
              <xsl:variable name="number" select="translate(cdsd:phoneNumber, translate(cdsd:phoneNumber, '0123456789', ''), '')" />
              <PhoneNo>
                <AreaCode><xsl:value-of select="number(concat('0', substring($number, 1, string-length($number) - 7)))" /></AreaCode>
                <PhoneNo><xsl:value-of select="number(concat('0', substring($number, string-length($number) - 6)))" /></PhoneNo>
                <Extension><xsl:value-of select="number(concat('0', cdsd:extension))" /></Extension>
                <PhoneNoType>
                  <Code>
                    <xsl:choose>
                      <xsl:when test="@phoneNumberType = 'W'">Work</xsl:when>
                      <xsl:when test="@phoneNumberType = 'C'">Cell</xsl:when>
                      <xsl:when test="preceding-sibling::cds:PhoneNumber[not(@phoneNumberType = 'W' or @phoneNumberType = 'C')]">Home</xsl:when>
                      <xsl:otherwise>Primary</xsl:otherwise>
                    </xsl:choose>
                  </Code>
                  <CodeTable>PHONENOTYPE</CodeTable>
                </PhoneNoType>
              </PhoneNo>
            </xsl:for-each>
            <Role>
              <RoleID><Identifier><xsl:value-of select="cds:PrimaryPhysician/cds:OHIPPhysicianId" /></Identifier></RoleID>
              <RoleType><Code /></RoleType>
              <xsl:for-each select="cds:PrimaryPhysician/cds:Name">
                <RoleName><FirstName><xsl:value-of select="cdsd:FirstName" /></FirstName><LastName><xsl:value-of select="cdsd:LastName" /></LastName></RoleName>
              </xsl:for-each>
              <RoleSite />
            </Role>
          </xsl:for-each>
          <xsl:for-each select="cds:FamilyHistory">
            <Family>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'Date'" /><xsl:with-param name="value" select="cds:StartDate" /></xsl:call-template>
              <Age><xsl:value-of select="number(concat('0', cds:AgeAtOnset))" /></Age>
              <xsl:call-template name="notes" />
              <xsl:call-template name="code"><xsl:with-param name="name" select="'FamilyType'" /><xsl:with-param name="code" select="cds:DiagnosisProcedureCode" />
                <xsl:with-param name="description" select="cds:ProblemDiagnosisProcedureDescription" /><xsl:with-param name="table" select="'PROBLEM'" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Treatment'" /><xsl:with-param name="code" select="cds:Treatment" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'RelationShip'" /><xsl:with-param name="code" select="cds:Relationship" /></xsl:call-template>
            </Family>
          </xsl:for-each>
          <xsl:for-each select="cds:ProblemList">
            <Problem>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'BegDate'" /><xsl:with-param name="value" select="cds:OnsetDate" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'EndDate'" /><xsl:with-param name="value" select="cds:ResolutionDate" /></xsl:call-template>
              <xsl:call-template name="notes" />
              <xsl:call-template name="code"><xsl:with-param name="name" select="'ProblemType'" /><xsl:with-param name="code" select="cds:DiagnosisCode" />
                <xsl:with-param name="description" select="cds:ProblemDiagnosisDescription" /><xsl:with-param name="table" select="'PROBLEM'" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'ProblemStatus'" /><xsl:with-param name="code" select="cds:ProblemStatus" /></xsl:call-template>
            </Problem>
          </xsl:for-each>
          <xsl:for-each select="cds:RiskFactors">
            <Risk>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'BegDate'" /><xsl:with-param name="value" select="cds:StartDate" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'EndDate'" /><xsl:with-param name="value" select="cds:EndDate" /></xsl:call-template>
              <Quantity><xsl:value-of select="cds:ExposureDetails" /></Quantity>
              <xsl:call-template name="notes" />
              <xsl:call-template name="code"><xsl:with-param name="name" select="'RiskType'" /><xsl:with-param name="code" select="cds:RiskFactorCode" />
                <xsl:with-param name="description" select="cds:RiskFactor" /><xsl:with-param name="table" select="'RISK'" /></xsl:call-template>
            </Risk>
          </xsl:for-each>
          <xsl:for-each select="cds:AllergiesAndAdverseReactions">
            <xsl:variable name="kind" select="cds:Code/cdsd:CodeType" />
            <xsl:variable name="value" select="cds:Code/cdsd:CodeValue" />
            <xsl:variable name="description" select="cds:OffendingAgentDescription" />
            <Allergy>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'Date'" /><xsl:with-param name="value" select="cds:StartDate" /></xsl:call-template>
              <xsl:call-template name="notes" />
              <xsl:choose>
                <xsl:when test="$kind = 'AllergyDrugDin'"><AllergyDrugDin><BrandName><xsl:value-of select="$description" /></BrandName><Din><xsl:value-of select="$value" /></Din></AllergyDrugDin></xsl:when>
                <xsl:when test="$kind = 'DrugIngredientList' or $kind = 'DrugIngredient'">
                  <xsl:element name="{$kind}"><Description><xsl:value-of select="$description" /></Description><Seq><xsl:value-of select="$value" /></Seq></xsl:element>
                </xsl:when>
                <xsl:when test="$kind = 'IngredientBase' or $kind = 'SpecificAllergy'">
                  <xsl:element name="{$kind}">
                    <Code><xsl:value-of select="$value" /></Code><Description><xsl:value-of select="$description" /></Description>
                    <CodeTable><xsl:if test="$kind = 'IngredientBase'">INGREDIENTBASE</xsl:if><xsl:if test="$kind = 'SpecificAllergy'">SPECIFIC</xsl:if></CodeTable>
                  </xsl:element>
                </xsl:when>
                <xsl:otherwise><AllergyCode><Code><xsl:value-of select="($value | $description)[1]" /></Code><CodeTable>ALLERGY</CodeTable></AllergyCode></xsl:otherwise>
              </xsl:choose>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Severity'" /><xsl:with-param name="code" select="cds:Severity" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Reaction'" /><xsl:with-param name="code" select="cds:Reaction" /></xsl:call-template>
            </Allergy>
          </xsl:for-each>
          <xsl:for-each select="cds:Immunizations">
            <Immunization>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'Date'" /><xsl:with-param name="value" select="cds:Date" /></xsl:call-template>
              <Refused><xsl:value-of select="cds:RefusedFlag = 'Y'" /></Refused>
              <xsl:call-template name="notes" />
              <xsl:call-template name="code"><xsl:with-param name="name" select="'ImmunizationType'" /><xsl:with-param name="code" select="cds:ImmunizationCode" />
                <xsl:with-param name="description" select="cds:ImmunizationName" /><xsl:with-param name="table" select="'IMMUNIZE'" /></xsl:call-template>
            </Immunization>
          </xsl:for-each>
          <xsl:for-each select="cds:AlertsAndSpecialNeeds">
            <Alert>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'BegDate'" /><xsl:with-param name="value" select="cds:DateActive" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'EndDate'" /><xsl:with-param name="value" select="cds:EndDate" /></xsl:call-template>
              <xsl:call-template name="notes" />
              <xsl:call-template name="code"><xsl:with-param name="name" select="'AlertType'" /><xsl:with-param name="code" select="cds:AlertCode" />
                <xsl:with-param name="description" select="cds:AlertCode/cdsd:StandardCodeDescription | cds:AlertDescription[not(../cds:AlertCode)]" />
                <xsl:with-param name="table" select="'ALERT'" /></xsl:call-template>
            </Alert>
          </xsl:for-each>
        </Patient>
      </xsl:for-each>
    </CdsDataSet>
  </xsl:template>

  <!-- a date column from a CDS date (yyyy-mm-dd, or its cdsd:FullDate), left out when there is none -->
  <xsl:template name="date">
    <xsl:param name="name" />
    <xsl:param name="value" />
    <xsl:if test="string-length(normalize-space($value)) >= 10">
      <xsl:element name="{$name}"><xsl:value-of select="concat(substring(normalize-space($value), 1, 10), 'T00:00:00')" /></xsl:element>
    </xsl:if>
  </xsl:template>

  <!-- a code row from a coded item (code table, code, description); one that is text only gives its text as code -->
  <xsl:template name="code">
    <xsl:param name="name" />
    <xsl:param name="code" />
    <xsl:param name="description" select="$code/cdsd:StandardCodeDescription" />
    <xsl:param name="table" />
    <xsl:if test="string($code) or string($description)">
      <xsl:element name="{$name}">
        <Code><xsl:value-of select="$code/cdsd:StandardCode | $code[not(*)]" /><xsl:if test="not($code)"><xsl:value-of select="$description" /></xsl:if></Code>
        <CodeTable><xsl:value-of select="$code/cdsd:StandardCodingSystem" /><xsl:if test="not($code/*)"><xsl:value-of select="$table" /></xsl:if></CodeTable>
        <Description><xsl:value-of select="$description" /></Description>
      </xsl:element>
    </xsl:if>
  </xsl:template>

  <xsl:template name="notes">
    <Notes><xsl:value-of select="cds:Notes" /></Notes>
  </xsl:template>
</xsl:stylesheet>
