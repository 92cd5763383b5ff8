<?xml version="1.0" encoding="utf-8"?>
<!--
  File›Data Port›Export in the OntarioMD CDS form (Utility.DataPortExportOmd): a patient's CdsDataSet, as the OmdCds read
  brings it (Clean'd, notes as plain text), as one CDS patient record. Its demographics and its clinical records: problems,
  risk factors, allergies, family history, immunizations and alerts. A coded item keeps the code, code table and description it
  has here, so that OmdCdsToHEROCds.xslt makes the same rows of it again.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns="cds" xmlns:cdsd="cds_dt">
  <xsl:output method="xml" encoding="utf-8" indent="yes" />

  <xsl:template match="/">
    <OmdCds>
      <xsl:for-each select="CdsDataSet/Patient[1]">
        <PatientRecord>
          <Demographics>
            <Names>
              <xsl:for-each select="Name[NameType/Code = 'Legal'][1]">
                <xsl:call-template name="text"><xsl:with-param name="name" select="'cdsd:NamePrefix'" /><xsl:with-param name="value" select="Title" /></xsl:call-template>
                <cdsd:LegalName namePurpose="L">
                  <cdsd:FirstName><cdsd:Part><xsl:value-of select="FirstName" /></cdsd:Part><cdsd:PartType>GIV</cdsd:PartType></cdsd:FirstName>
                  <cdsd:LastName><cdsd:Part><xsl:value-of select="LastName" /></cdsd:Part><cdsd:PartType>FAMC</cdsd:PartType></cdsd:LastName>
                  <xsl:if test="string(MiddleName)">
                    <cdsd:OtherName><cdsd:Part><xsl:value-of select="MiddleName" /></cdsd:Part><cdsd:PartType>GIV</cdsd:PartType></cdsd:OtherName>
                  </xsl:if>
                </cdsd:LegalName>
              </xsl:for-each>
            </Names>
            <xsl:call-template name="date"><xsl:with-param name="name" select="'DateOfBirth'" /><xsl:with-param name="value" select="BirthDate" /></xsl:call-template>
            <xsl:for-each select="PatientID[PatientIDType/Code = 'HealthNo'][1]">
              <HealthCard>
                <cdsd:Number><xsl:value-of select="Identifier" /></cdsd:Number>
                <xsl:call-template name="text"><xsl:with-param name="name" select="'cdsd:Version'" /><xsl:with-param name="value" select="Version" /></xsl:call-template>
                <xsl:call-template name="date"><xsl:with-param name="name" select="'cdsd:ExpiryDate'" /><xsl:with-param name="value" select="EndDate" /></xsl:call-template>
                <cdsd:ProvinceCode>CA-<xsl:value-of select="PatientAssignor/NameSpace" /></cdsd:ProvinceCode>
              </HealthCard>
            </xsl:for-each>
            <xsl:for-each select="PatientID[PatientIDType/Code = 'ChartNo'][1]">
              <ChartNumber><xsl:value-of select="Identifier" /></ChartNumber>
            </xsl:for-each>
            <Gender>
              <xsl:choose>
                <xsl:when test="Sex = 'F' or Sex = 'M'"><xsl:value-of select="Sex" /></xsl:when>
                <xsl:otherwise>U</xsl:otherwise>
              </xsl:choose>
            </Gender>
            <UniqueVendorIdSequence><xsl:value-of select="PatientID[PatientIDType/Code = 'LocalGuid']/Identifier" /></UniqueVendorIdSequence>
            <xsl:for-each select="Address">
              <Address addressType="{substring('MR', 1 + (AddressType/Code = 'Primary'), 1)}">
                <cdsd:Structured>
                  <cdsd:Line1><xsl:value-of select="Address1" /></cdsd:Line1>
                  <xsl:call-template name="text"><xsl:with-param name="name" select="'cdsd:Line2'" /><xsl:with-param name="value" select="Address2" /></xsl:call-template>
                  <cdsd:City><xsl:value-of select="City" /></cdsd:City>
                  <!-- the country as its ISO code where the program names it (Canada, U.S.A.) -->
                  <cdsd:CountrySubdivisionCode>
                    <xsl:choose>
                      <xsl:when test="Country/Code = 'U.S.A.'">US</xsl:when>
                      <xsl:when test="Country/Code = 'Canada' or not(string(Country/Code))">CA</xsl:when>
                      <xsl:otherwise><xsl:value-of select="Country/Code" /></xsl:otherwise>
                    </xsl:choose>
                    <xsl:value-of select="concat('-', Province/Code)" />
                  </cdsd:CountrySubdivisionCode>
                  <cdsd:PostalZipCode><cdsd:PostalCode><xsl:value-of select="Postal" /></cdsd:PostalCode></cdsd:PostalZipCode>
                </cdsd:Structured>
              </Address>
            </xsl:for-each>
            <xsl:for-each select="PhoneNo[PhoneNo > 0]">
              <xsl:sort select="SequenceNo" data-type="number" />
              <PhoneNumber>
                <xsl:attribute name="phoneNumberType">
                  <xsl:choose>
                    <xsl:when test="PhoneNoType/Code = 'Work'">W</xsl:when>
                    <xsl:when test="PhoneNoType/Code = 'Cell'">C</xsl:when>
                    <xsl:otherwise>R</xsl:otherwise>
                  </xsl:choose>
                </xsl:attribute>
                <cdsd:phoneNumber><xsl:value-of select="concat(AreaCode[. > 0], format-number(PhoneNo, '0000000'))" /></cdsd:phoneNumber>
                <xsl:if test="Extension > 0"><cdsd:extension><xsl:value-of select="Extension" /></cdsd:extension></xsl:if>
              </PhoneNumber>
            </xsl:for-each>
            <xsl:call-template name="text"><xsl:with-param name="name" select="'NoteAboutPatient'" /><xsl:with-param name="value" select="Notes" /></xsl:call-template>
            <xsl:if test="Fhn = 'true'">
              <EnrollmentStatus>1</EnrollmentStatus>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'EnrollmentDate'" /><xsl:with-param name="value" select="RosterDate" /></xsl:call-template>
            </xsl:if>
            <xsl:for-each select="Role[not(RoleType/Code = 'REF')][1]">
              <PrimaryPhysician>
                <Name>
                  <cdsd:FirstName><xsl:value-of select="RoleName/FirstName" /></cdsd:FirstName>
                  <cdsd:LastName><xsl:value-of select="RoleName/LastName" /></cdsd:LastName>
                </Name>
                <OHIPPhysicianId><xsl:value-of select="RoleID/Identifier" /></OHIPPhysicianId>
              </PrimaryPhysician>
            </xsl:for-each>
            <xsl:call-template name="text"><xsl:with-param name="name" select="'Email'" /><xsl:with-param name="value" select="Email" /></xsl:call-template>
            <PersonStatusCode><xsl:value-of select="substring('AI', 1 + (Inactive = 'true'), 1)" /></PersonStatusCode>
          </Demographics>
          <xsl:for-each select="Family">
            <FamilyHistory>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'StartDate'" /><xsl:with-param name="value" select="Date" /></xsl:call-template>
              <xsl:if test="Age > 0"><AgeAtOnset><xsl:value-of select="Age" /></AgeAtOnset></xsl:if>
              <ProblemDiagnosisProcedureDescription><xsl:value-of select="FamilyType/Description" /></ProblemDiagnosisProcedureDescription>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'DiagnosisProcedureCode'" /><xsl:with-param name="row" select="FamilyType" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Treatment'" /><xsl:with-param name="row" select="Treatment" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Relationship'" /><xsl:with-param name="row" select="RelationShip" /></xsl:call-template>
              <xsl:call-template name="notes" />
            </FamilyHistory>
          </xsl:for-each>
          <xsl:for-each select="Problem">
            <ProblemList>
              <ProblemDiagnosisDescription><xsl:value-of select="ProblemType/Description" /></ProblemDiagnosisDescription>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'DiagnosisCode'" /><xsl:with-param name="row" select="ProblemType" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'ProblemStatus'" /><xsl:with-param name="row" select="ProblemStatus" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'OnsetDate'" /><xsl:with-param name="value" select="BegDate" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'ResolutionDate'" /><xsl:with-param name="value" select="EndDate" /></xsl:call-template>
              <xsl:call-template name="notes" />
            </ProblemList>
          </xsl:for-each>
          <xsl:for-each select="Risk">
            <RiskFactors>
              <RiskFactor><xsl:value-of select="RiskType/Description" /></RiskFactor>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'RiskFactorCode'" /><xsl:with-param name="row" select="RiskType" /></xsl:call-template>
              <xsl:call-template name="text"><xsl:with-param name="name" select="'ExposureDetails'" /><xsl:with-param name="value" select="Quantity" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'StartDate'" /><xsl:with-param name="value" select="BegDate" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'EndDate'" /><xsl:with-param name="value" select="EndDate" /></xsl:call-template>
              <xsl:call-template name="notes" />
            </RiskFactors>
          </xsl:for-each>
          <xsl:for-each select="Allergy">
            <!-- the allergen is the row of its kind (brand, generic, ingredient, base, group or user-defined) that has a value -->
            <xsl:variable name="agent" select="(AllergyDrugDin[string(BrandName)] | DrugIngredientList[string(Description)] |
              DrugIngredient[string(Description)] | IngredientBase[string(Code)] | SpecificAllergy[string(Code)] | AllergyCode[string(Code)])[1]" />
            <AllergiesAndAdverseReactions>
              <OffendingAgentDescription><xsl:value-of select="$agent/BrandName | $agent/Description | $agent/self::AllergyCode/Code" /></OffendingAgentDescription>
              <Code>
                <cdsd:CodeType><xsl:value-of select="local-name($agent)" /></cdsd:CodeType>
                <cdsd:CodeValue><xsl:value-of select="$agent/Din | $agent/Seq | $agent/Code" /></cdsd:CodeValue>
              </Code>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Reaction'" /><xsl:with-param name="row" select="Reaction" /></xsl:call-template>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'Severity'" /><xsl:with-param name="row" select="Severity" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'StartDate'" /><xsl:with-param name="value" select="Date" /></xsl:call-template>
              <xsl:call-template name="notes" />
            </AllergiesAndAdverseReactions>
          </xsl:for-each>
          <xsl:for-each select="Immunization">
            <Immunizations>
              <ImmunizationName><xsl:value-of select="ImmunizationType/Description" /></ImmunizationName>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'ImmunizationCode'" /><xsl:with-param name="row" select="ImmunizationType" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'Date'" /><xsl:with-param name="value" select="Date" /></xsl:call-template>
              <RefusedFlag><xsl:value-of select="substring('NY', 1 + (Refused = 'true'), 1)" /></RefusedFlag>
              <xsl:call-template name="notes" />
            </Immunizations>
          </xsl:for-each>
          <xsl:for-each select="Alert">
            <AlertsAndSpecialNeeds>
              <AlertDescription>
                <xsl:value-of select="AlertType/Description[string(.)]" />
                <xsl:if test="not(string(AlertType/Description))"><xsl:value-of select="AlertType/Code" /></xsl:if>
              </AlertDescription>
              <xsl:call-template name="code"><xsl:with-param name="name" select="'AlertCode'" /><xsl:with-param name="row" select="AlertType" /></xsl:call-template>
              <xsl:call-template name="notes" />
              <xsl:call-template name="date"><xsl:with-param name="name" select="'DateActive'" /><xsl:with-param name="value" select="BegDate" /></xsl:call-template>
              <xsl:call-template name="date"><xsl:with-param name="name" select="'EndDate'" /><xsl:with-param name="value" select="EndDate" /></xsl:call-template>
            </AlertsAndSpecialNeeds>
          </xsl:for-each>
        </PatientRecord>
      </xsl:for-each>
    </OmdCds>
  </xsl:template>

  <!-- an element with a text, left out when the text is empty -->
  <xsl:template name="text">
    <xsl:param name="name" />
    <xsl:param name="value" />
    <xsl:if test="string($value)"><xsl:element name="{$name}"><xsl:value-of select="$value" /></xsl:element></xsl:if>
  </xsl:template>

  <!-- a date (yyyy-mm-dd), left out for none (the program's 1899-12-30) -->
  <xsl:template name="date">
    <xsl:param name="name" />
    <xsl:param name="value" />
    <xsl:if test="string($value) and not(starts-with($value, '1899-12-30'))">
      <xsl:element name="{$name}"><xsl:value-of select="substring($value, 1, 10)" /></xsl:element>
    </xsl:if>
  </xsl:template>

  <!-- a coded item: its code table, code and description -->
  <xsl:template name="code">
    <xsl:param name="name" />
    <xsl:param name="row" />
    <xsl:for-each select="$row[string(Code)][1]">
      <xsl:element name="{$name}">
        <cdsd:StandardCodingSystem><xsl:value-of select="CodeTable" /></cdsd:StandardCodingSystem>
        <cdsd:StandardCode><xsl:value-of select="Code" /></cdsd:StandardCode>
        <xsl:call-template name="text"><xsl:with-param name="name" select="'cdsd:StandardCodeDescription'" /><xsl:with-param name="value" select="Description" /></xsl:call-template>
      </xsl:element>
    </xsl:for-each>
  </xsl:template>

  <xsl:template name="notes">
    <xsl:call-template name="text"><xsl:with-param name="name" select="'Notes'" /><xsl:with-param name="value" select="Notes" /></xsl:call-template>
  </xsl:template>
</xsl:stylesheet>
