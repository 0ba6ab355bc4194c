using System;
using System.Xml.Serialization;

namespace clsCorreios.Classes.XML
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class servico_adicional {

        private short[] codigo_servico_adicionalField;

        private string valor_declaradoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("codigo_servico_adicional")]
        public short[] codigo_servico_adicional {
            get {
                return this.codigo_servico_adicionalField;
            }
            set {
                this.codigo_servico_adicionalField = value;
            }
        }

        /// <remarks/>
        public string valor_declarado {
            get {
                return this.valor_declaradoField;
            }
            set {
                this.valor_declaradoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class remetente {

        private string numero_contratoField;

        private sbyte numero_diretoriaField;

        private string codigo_administrativoField;

        private string nome_remetenteField;

        private string logradouro_remetenteField;

        private string numero_remetenteField;

        private string complemento_remetenteField;

        private string bairro_remetenteField;

        private string cep_remetenteField;

        private string cidade_remetenteField;

        private uf_remetente uf_remetenteField;

        private string telefone_remetenteField;

        private string fax_remetenteField;

        private string email_remetenteField;

        private string celular_remetenteField;

        private string cpf_cnpj_remetenteField;

        private string ciencia_conteudo_proibidoField;

        /// <remarks/>
        public string numero_contrato {
            get {
                return this.numero_contratoField;
            }
            set {
                this.numero_contratoField = value;
            }
        }

        /// <remarks/>
        public sbyte numero_diretoria {
            get {
                return this.numero_diretoriaField;
            }
            set {
                this.numero_diretoriaField = value;
            }
        }

        /// <remarks/>
        public string codigo_administrativo {
            get {
                return this.codigo_administrativoField;
            }
            set {
                this.codigo_administrativoField = value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection nome_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.nome_remetenteField);
            }
            set {
                this.nome_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection logradouro_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.logradouro_remetenteField);
            }
            set {
                this.logradouro_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public string numero_remetente {
            get {
                return this.numero_remetenteField;
            }
            set {
                this.numero_remetenteField = value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection complemento_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.complemento_remetenteField);
            }
            set {
                this.complemento_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection bairro_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.bairro_remetenteField);
            }
            set {
                this.bairro_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection cep_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.cep_remetenteField);
            }
            set {
                this.cep_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection cidade_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.cidade_remetenteField);
            }
            set {
                this.cidade_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public uf_remetente uf_remetente {
            get {
                return this.uf_remetenteField;
            }
            set {
                this.uf_remetenteField = value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection telefone_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.telefone_remetenteField);
            }
            set {
                this.telefone_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection fax_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.fax_remetenteField);
            }
            set {
                this.fax_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection email_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.email_remetenteField);
            }
            set {
                this.email_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection celular_remetente {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.celular_remetenteField);
            }
            set {
                this.celular_remetenteField = value.Value;
            }
        }

        /// <remarks/>
        public string cpf_cnpj_remetente {
            get {
                return this.cpf_cnpj_remetenteField;
            }
            set {
                this.cpf_cnpj_remetenteField = value;
            }
        }

        /// <remarks/>
        public string ciencia_conteudo_proibido {
            get {
                return this.ciencia_conteudo_proibidoField;
            }
            set {
                this.ciencia_conteudo_proibidoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class plp {

        private string id_plpField;

        private string valor_globalField;

        private string mcu_unidade_postagemField;

        private string nome_unidade_postagemField;

        private string cartao_postagemField;

        /// <remarks/>
        public string id_plp {
            get {
                return this.id_plpField;
            }
            set {
                this.id_plpField = value;
            }
        }

        /// <remarks/>
        public string valor_global {
            get {
                return this.valor_globalField;
            }
            set {
                this.valor_globalField = value;
            }
        }

        /// <remarks/>
        public string mcu_unidade_postagem {
            get {
                return this.mcu_unidade_postagemField;
            }
            set {
                this.mcu_unidade_postagemField = value;
            }
        }

        /// <remarks/>
        public string nome_unidade_postagem {
            get {
                return this.nome_unidade_postagemField;
            }
            set {
                this.nome_unidade_postagemField = value;
            }
        }

        /// <remarks/>
        public string cartao_postagem {
            get {
                return this.cartao_postagemField;
            }
            set {
                this.cartao_postagemField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class objeto_postal {

        private string numero_etiquetaField;

        private string codigo_objeto_clienteField;

        private string codigo_servico_postagemField;

        private string cubagemField;

        private string pesoField;

        private string rt1Field;

        private string rt2Field;

        private string restricao_anacField;

        private destinatario destinatarioField;

        private nacional nacionalField;

        private servico_adicional servico_adicionalField;

        private dimensao_objeto dimensao_objetoField;

        private string data_postagem_saraField;

        private sbyte status_processamentoField;

        private string numero_comprovante_postagemField;

        private string valor_cobradoField;

        /// <remarks/>
        public string numero_etiqueta {
            get {
                return this.numero_etiquetaField;
            }
            set {
                this.numero_etiquetaField = value;
            }
        }

        /// <remarks/>
        public string codigo_objeto_cliente {
            get {
                return this.codigo_objeto_clienteField;
            }
            set {
                this.codigo_objeto_clienteField = value;
            }
        }

        /// <remarks/>
        public string codigo_servico_postagem {
            get {
                return this.codigo_servico_postagemField;
            }
            set {
                this.codigo_servico_postagemField = value;
            }
        }

        /// <remarks/>
        public string cubagem {
            get {
                return this.cubagemField;
            }
            set {
                this.cubagemField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string peso {
            get {
                return this.pesoField;
            }
            set {
                this.pesoField = value;
            }
        }

        /// <remarks/>
        public string rt1 {
            get {
                return this.rt1Field;
            }
            set {
                this.rt1Field = value;
            }
        }

        /// <remarks/>
        public string rt2 {
            get {
                return this.rt2Field;
            }
            set {
                this.rt2Field = value;
            }
        }

        /// <remarks/>
        public string restricao_anac {
            get {
                return this.restricao_anacField;
            }
            set {
                this.restricao_anacField = value;
            }
        }

        /// <remarks/>
        public destinatario destinatario {
            get {
                return this.destinatarioField;
            }
            set {
                this.destinatarioField = value;
            }
        }

        /// <remarks/>
        public nacional nacional {
            get {
                return this.nacionalField;
            }
            set {
                this.nacionalField = value;
            }
        }

        /// <remarks/>
        public servico_adicional servico_adicional {
            get {
                return this.servico_adicionalField;
            }
            set {
                this.servico_adicionalField = value;
            }
        }

        /// <remarks/>
        public dimensao_objeto dimensao_objeto {
            get {
                return this.dimensao_objetoField;
            }
            set {
                this.dimensao_objetoField = value;
            }
        }

        /// <remarks/>
        public string data_postagem_sara {
            get {
                return this.data_postagem_saraField;
            }
            set {
                this.data_postagem_saraField = value;
            }
        }

        /// <remarks/>
        public sbyte status_processamento {
            get {
                return this.status_processamentoField;
            }
            set {
                this.status_processamentoField = value;
            }
        }

        /// <remarks/>
        public string numero_comprovante_postagem {
            get {
                return this.numero_comprovante_postagemField;
            }
            set {
                this.numero_comprovante_postagemField = value;
            }
        }

        /// <remarks/>
        public string valor_cobrado {
            get {
                return this.valor_cobradoField;
            }
            set {
                this.valor_cobradoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class destinatario {

        private string nome_destinatarioField;

        private string telefone_destinatarioField;

        private string celular_destinatarioField;

        private string email_destinatarioField;

        private string logradouro_destinatarioField;

        private string complemento_destinatarioField;

        private string numero_end_destinatarioField;

        private string cpf_cnpj_destinatarioField;

        /// <remarks/>
        public System.Xml.XmlCDataSection nome_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.nome_destinatarioField);
            }
            set {
                this.nome_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection telefone_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.telefone_destinatarioField);
            }
            set {
                this.telefone_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection celular_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.celular_destinatarioField);
            }
            set {
                this.celular_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection email_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.email_destinatarioField);
            }
            set {
                this.email_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection logradouro_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.logradouro_destinatarioField);
            }
            set {
                this.logradouro_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection complemento_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.complemento_destinatarioField);
            }
            set {
                this.complemento_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public string numero_end_destinatario {
            get {
                return this.numero_end_destinatarioField;
            }
            set {
                this.numero_end_destinatarioField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string cpf_cnpj_destinatario {
            get {
                return this.cpf_cnpj_destinatarioField;
            }
            set {
                this.cpf_cnpj_destinatarioField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class nacional {

        private string bairro_destinatarioField;

        private string cidade_destinatarioField;

        private uf_destinatario uf_destinatarioField;

        private string cep_destinatarioField;

        private string codigo_usuario_postalField;

        private string centro_custo_clienteField;

        private string numero_nota_fiscalField;

        private string serie_nota_fiscalField;

        private string valor_nota_fiscalField;

        private string natureza_nota_fiscalField;

        private string descricao_objetoField;

        private string valor_a_cobrarField;

        /// <remarks/>
        public System.Xml.XmlCDataSection bairro_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.bairro_destinatarioField);
            }
            set {
                this.bairro_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection cidade_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.cidade_destinatarioField);
            }
            set {
                this.cidade_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public uf_destinatario uf_destinatario {
            get {
                return this.uf_destinatarioField;
            }
            set {
                this.uf_destinatarioField = value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection cep_destinatario {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.cep_destinatarioField);
            }
            set {
                this.cep_destinatarioField = value.Value;
            }
        }

        /// <remarks/>
        public string codigo_usuario_postal {
            get {
                return this.codigo_usuario_postalField;
            }
            set {
                this.codigo_usuario_postalField = value;
            }
        }

        /// <remarks/>
        public string centro_custo_cliente {
            get {
                return this.centro_custo_clienteField;
            }
            set {
                this.centro_custo_clienteField = value;
            }
        }

        /// <remarks/>
        public string numero_nota_fiscal {
            get {
                return this.numero_nota_fiscalField;
            }
            set {
                this.numero_nota_fiscalField = value;
            }
        }

        /// <remarks/>
        public string serie_nota_fiscal {
            get {
                return this.serie_nota_fiscalField;
            }
            set {
                this.serie_nota_fiscalField = value;
            }
        }

        /// <remarks/>
        public string valor_nota_fiscal {
            get {
                return this.valor_nota_fiscalField;
            }
            set {
                this.valor_nota_fiscalField = value;
            }
        }

        /// <remarks/>
        public string natureza_nota_fiscal {
            get {
                return this.natureza_nota_fiscalField;
            }
            set {
                this.natureza_nota_fiscalField = value;
            }
        }

        /// <remarks/>
        public System.Xml.XmlCDataSection descricao_objeto {
            get {
                return new System.Xml.XmlDocument().CreateCDataSection(this.descricao_objetoField);
            }
            set {
                this.descricao_objetoField = value.Value;
            }
        }

        /// <remarks/>
        public string valor_a_cobrar {
            get {
                return this.valor_a_cobrarField;
            }
            set {
                this.valor_a_cobrarField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class dimensao_objeto {

        private short tipo_objetoField;

        private string dimensao_alturaField;

        private string dimensao_larguraField;

        private string dimensao_comprimentoField;

        private string dimensao_diametroField;

        /// <remarks/>
        public short tipo_objeto {
            get {
                return this.tipo_objetoField;
            }
            set {
                this.tipo_objetoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string dimensao_altura {
            get {
                return this.dimensao_alturaField;
            }
            set {
                this.dimensao_alturaField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string dimensao_largura {
            get {
                return this.dimensao_larguraField;
            }
            set {
                this.dimensao_larguraField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string dimensao_comprimento {
            get {
                return this.dimensao_comprimentoField;
            }
            set {
                this.dimensao_comprimentoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string dimensao_diametro {
            get {
                return this.dimensao_diametroField;
            }
            set {
                this.dimensao_diametroField = value;
            }
        }
    }
}
