<?xml version="1.0" encoding="UTF-8"?>
<!-- The original chain of a CFDI 4.0: "||", then the value of every attribute of the invoice and its
     complements in document order, each after a "|", then "||". Sello and Certificado of the
     Comprobante, xsi:schemaLocation, cfdi:Addenda and the stamp (tfd) are left out. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:cfdi="http://www.sat.gob.mx/cfd/4"
                xmlns:tfd="http://www.sat.gob.mx/TimbreFiscalDigital">
  <xsl:output method="text" encoding="UTF-8"/>
  <xsl:template match="/">
    <xsl:text>|</xsl:text>
    <xsl:for-each select="cfdi:Comprobante/descendant-or-self::*[not(ancestor-or-self::cfdi:Addenda or ancestor-or-self::tfd:TimbreFiscalDigital)]/@*[namespace-uri() = '' and not(parent::cfdi:Comprobante and (local-name() = 'Sello' or local-name() = 'Certificado'))]">
      <xsl:text>|</xsl:text>
      <xsl:value-of select="normalize-space(.)"/>
    </xsl:for-each>
    <xsl:text>||</xsl:text>
  </xsl:template>
</xsl:stylesheet>
