Public Class Comandos_SINTEGRA_Critica

   ''' <summary>
   ''' Lists tb_ecf rows for days and terminals with no sales of status Q, A, C or D. The outer
   ''' apply counts such sales per day, and isnull turns a missing count into 0.
   ''' </summary>
   Public Shared Function Select60ECFxVendas() As String
      Return $" declare @codloja varchar(10) = @pcodloja 
 declare @dtinicio varchar(20) = @pdtinicio 
 declare @dtfim varchar(20) = @pdtfim 
 
 select 
       isnull(vd1.qtd_venda, 0) as qtd_venda, 
       ecf.dta_ecf, 
       ecf.nro_terminal, 
       ecf.nro_serie, 
       ecf.vlr_bruto 
    from  
       tb_ecf ecf with(nolock) 
    outer apply 
       ( 
       select cast(vd1.dta_hra_venda as date) as dta_venda, count(*) as qtd_venda 
       from tb_vendas vd1 with(nolock) 
       where 
          ecf.cod_loja = vd1.cod_loja 
          and ecf.dta_ecf = cast(vd1.dta_hra_venda as date) 
          and ecf.nro_terminal = vd1.cod_terminal 
          and vd1.sts_venda in ('Q', 'A', 'C', 'D') 
       group by cast(vd1.dta_hra_venda as date) 
       ) vd1 
    where 
       cod_loja = @codloja 
       and ecf.dta_ecf >= @dtinicio 
       and ecf.dta_ecf <= @dtfim 
       and isnull(qtd_venda, 0) <= 0 
    order by 
       ecf.dta_ecf, 
       ecf.nro_serie 
 
"
   End Function

   ''' <summary>
   ''' Lists sales counts per day and terminal that have no tb_ecf row for that store, day and
   ''' terminal. Because the left join then leaves ecf.nro_serie null, nro_serie_ecf falls back to
   ''' the top 1 serial recorded for that terminal in any store or date.
   ''' </summary>
   Public Shared Function Select60VendasxECF() As String
      Return $" declare @codloja varchar(10) = @pcodloja 
 declare @dtinicio varchar(20) = @pdtinicio 
 declare @dtfim varchar(20) = @pdtfim 
 
 select 
       cast(vd1.dta_hra_venda as date) as dta_venda, 
       vd1.cod_terminal, 
       count(*) as qtd_venda, 
       ecf.nro_serie, 
       case when isnull(ecf.nro_serie, '') = '' 
          then (select top 1 nro_serie from tb_ecf ecft with(nolock) where ecft.nro_terminal = vd1.cod_terminal) 
          else ecf.nro_serie 
          end as nro_serie_ecf 
    from 
       tb_vendas vd1 with(nolock) 
    left outer join tb_ecf ecf with(nolock) on 
       vd1.cod_loja = ecf.cod_loja 
       and cast(vd1.dta_hra_venda as date) = ecf.dta_ecf 
       and vd1.cod_terminal = ecf.nro_terminal 
    where 
       vd1.cod_loja = @codloja 
       and vd1.dta_hra_venda >= @dtinicio 
       and vd1.dta_hra_venda <= @dtfim 
       and isnull(ecf.nro_terminal, '') = '' 
    group by 
       cast(vd1.dta_hra_venda as date), 
       vd1.cod_terminal, 
       ecf.nro_serie 
    order by 
       cast(vd1.dta_hra_venda as date), 
       ecf.nro_serie 
 
"
   End Function

End Class
