<?xml version="1.0" encoding="UTF-8"?>
<!--
  Turns the DataSet-shaped XML of EdexMLData (school, groepen/groep, leerlingen/leerling,
  leerkrachten/leerkracht, leerkracht_groepen/leerkracht_groep) into EDEXML. Elements without a
  value are left out; the columns of each table stand in the schema's order already.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance" exclude-result-prefixes="xsi">

  <xsl:key name="groepenVanLeerkracht" match="leerkracht_groep" use="key_leerkracht"/>

  <xsl:template match="/EDEX">
    <EDEX xsi:noNamespaceSchemaLocation="EDEXML.structuur.xsd">
      <xsl:apply-templates select="school|groepen|leerlingen|leerkrachten"/>
    </EDEX>
  </xsl:template>

  <xsl:template match="school|groepen|leerlingen|leerkrachten">
    <xsl:copy>
      <xsl:apply-templates select="*"/>
    </xsl:copy>
  </xsl:template>

  <!-- The school year stands once, in school. -->
  <xsl:template match="groepen/groep|leerling">
    <xsl:copy>
      <xsl:copy-of select="@key"/>
      <xsl:apply-templates select="*[name() != 'schooljaar']"/>
    </xsl:copy>
  </xsl:template>

  <xsl:template match="leerling/groep">
    <xsl:if test="normalize-space(.) != ''">
      <groep key="{.}"/>
    </xsl:if>
  </xsl:template>

  <xsl:template match="leerkracht">
    <leerkracht key="{@key}">
      <xsl:apply-templates select="achternaam|voorvoegsel|voorletters-1|roepnaam"/>
      <xsl:if test="key('groepenVanLeerkracht', @key)">
        <groepen>
          <xsl:for-each select="key('groepenVanLeerkracht', @key)">
            <groep key="{key_groep}"/>
          </xsl:for-each>
        </groepen>
      </xsl:if>
      <xsl:apply-templates select="mutatiedatum"/>
    </leerkracht>
  </xsl:template>

  <xsl:template match="*">
    <xsl:if test="normalize-space(.) != ''">
      <xsl:copy>
        <xsl:value-of select="."/>
      </xsl:copy>
    </xsl:if>
  </xsl:template>

</xsl:stylesheet>
