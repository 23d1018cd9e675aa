<?xml version="1.0" encoding="UTF-8"?>
<!-- The original chain of a CFDI 4.0: "||", then the value of every attribute of the invoice and its
     complements in document order, each after a "|", then "||". Sello and Certificado of the
     Comprobante, xsi:schemaLocation, cfdi:Addenda and the stamp (tfd) are left out. The
     Comprobante's own cfdi:Impuestos gives each Retencion, then TotalImpuestosRetenidos, then each
     Traslado, then TotalImpuestosTrasladados, as SAT's stylesheet does. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns:cfdi="http://www.sat.gob.mx/cfd/4"
                xmlns:tfd="http://www.sat.gob.mx/TimbreFiscalDigital">
  <xsl:output method="text" encoding="UTF-8"/>
  <xsl:template match="/">
    <xsl:text>|</xsl:text>
    <xsl:apply-templates select="cfdi:Comprobante"/>
    <xsl:text>||</xsl:text>
  </xsl:template>
  <xsl:template match="*">
    <xsl:apply-templates select="@*[namespace-uri() = '' and not(parent::cfdi:Comprobante and (local-name() = 'Sello' or local-name() = 'Certificado'))]"/>
    <xsl:apply-templates select="*"/>
  </xsl:template>
  <xsl:template match="@*">
    <xsl:text>|</xsl:text>
    <xsl:value-of select="normalize-space(.)"/>
  </xsl:template>
  <xsl:template match="cfdi:Addenda | tfd:TimbreFiscalDigital"/>
  <xsl:template match="cfdi:Comprobante/cfdi:Impuestos">
    <xsl:apply-templates select="cfdi:Retenciones/cfdi:Retencion"/>
    <xsl:apply-templates select="@TotalImpuestosRetenidos"/>
    <xsl:apply-templates select="cfdi:Traslados/cfdi:Traslado"/>
    <xsl:apply-templates select="@TotalImpuestosTrasladados"/>
  </xsl:template>
</xsl:stylesheet>
